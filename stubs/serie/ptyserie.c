/*
 * Stand-in de las líneas de módem de un puerto serie real: biblioteca que se carga con LD_PRELOAD
 * para que el SerialPort de Mono abra un pseudo-terminal (socat). Un pseudo-terminal no tiene
 * líneas de módem y contesta ENOTTY a TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC; aquí esas cuatro
 * peticiones se dan por buenas, como si no hubiera ninguna línea activa. Lo demás pasa sin tocar.
 * Compilar: gcc -shared -fPIC -o libptyserie.so ptyserie.c -ldl
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long peticion, ...)
{
    static int (*ioctl_real)(int, unsigned long, ...);
    va_list args;
    void *arg;
    int resultado;

    va_start(args, peticion);
    arg = va_arg(args, void *);
    va_end(args);
    if (!ioctl_real)
        ioctl_real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    resultado = ioctl_real(fd, peticion, arg);
    if (resultado == -1 && errno == ENOTTY &&
        (peticion == TIOCMGET || peticion == TIOCMSET || peticion == TIOCMBIS || peticion == TIOCMBIC)) {
        if (peticion == TIOCMGET && arg)
            *(int *)arg = 0;
        errno = 0;
        return 0;
    }
    return resultado;
}
