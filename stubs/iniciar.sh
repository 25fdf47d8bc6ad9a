#!/usr/bin/env bash
# Orden de arranque del programa en esta máquina (stand-in del puesto Windows con el SAI conectado):
# compila si hace falta, une un pseudo-terminal, enlazado como COM1 en la carpeta del programa, al
# SAI simulado (socat), deja el stand-in de shutdown.exe junto al programa y arranca UPSDalritia.exe
# con Mono en el DISPLAY del usuario. Al cerrarse el programa se paran los stand-ins.
# Variables: PUERTO (COM1), REGISTROS (fichero de registros del SAI, por defecto registros.txt en la
# carpeta del programa, copiado de stubs/SAISimulado/registros.txt si no existe).
set -euo pipefail
RAIZ=$(cd "$(dirname "$0")/.." && pwd)
SALIDA="$RAIZ/002_UPSDalritia/src/bin/Debug/net48"
SAI="$RAIZ/stubs/SAISimulado/bin/Debug/net48/SAISimulado.exe"
APAGADO="$RAIZ/stubs/shutdown/bin/Debug/net48/shutdown.exe"
PUERTO="${PUERTO:-COM1}"
REGISTROS="${REGISTROS:-$SALIDA/registros.txt}"

dotnet build "$RAIZ/UPSDalritia.sln" -nologo -v q
if [ ! -f "$SALIDA/libptyserie.so" ] || [ "$RAIZ/stubs/serie/ptyserie.c" -nt "$SALIDA/libptyserie.so" ]; then
  gcc -shared -fPIC -o "$SALIDA/libptyserie.so" "$RAIZ/stubs/serie/ptyserie.c" -ldl
fi
cp "$APAGADO" "$SALIDA/"
[ -f "$REGISTROS" ] || cp "$RAIZ/stubs/SAISimulado/registros.txt" "$REGISTROS"

socat "PTY,link=$SALIDA/$PUERTO,raw,echo=0" "EXEC:mono $SAI $REGISTROS" &
PID_SAI=$!
trap 'kill $PID_SAI 2>/dev/null || true' EXIT
for _ in $(seq 50); do [ -e "$SALIDA/$PUERTO" ] && break; sleep 0.1; done

cd "$SALIDA"
LD_PRELOAD="$SALIDA/libptyserie.so" MONO_IOMAP=all mono UPSDalritia.exe
