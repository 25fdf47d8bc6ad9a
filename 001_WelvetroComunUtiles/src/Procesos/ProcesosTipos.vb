Namespace Procesos
    ''' <summary>
    ''' Posibles acciones que se pueden solicitar a un Proceso
    ''' </summary>
    ''' <seealso cref="ETipoProceso">ETipoProceso</seealso>
    <System.Serializable()> _
   Public Enum EAccionesProcesos
        ''' <summary>
        ''' Nulo is 0, the default. These values are queued in IProceso.Acciones, which dequeues
        ''' them in insertion order.
        ''' </summary>
        Nulo
        Parar
        Arrancar
        DameConfiguracion
        DameEstado
        CambiaConfiguracion
    End Enum

    ''' <summary>
    ''' Tipo de Proceso
    ''' </summary>
    ''' <remarks>
    ''' ETipoProceso.Persistente_Activo El proceso va arrancando y parando por si mismo, generando eventos OnCaido y OnArrancado.
    ''' ETipoProceso.Persistente_Pasivo El proceso se arranca bajo demanda para ejecutar su accion estandar cuando se solicita.
    ''' ETipoProceso.Programado El proceso se arranca Bajo Demanda periódicamente en las horas programadas con el objeto Programacion
    ''' ETipoProceso.Nulo Por defecto, se usa en la inicializacion
    ''' </remarks>
    <System.Serializable()> _
    Public Enum ETipoProceso
        Nulo
        Persistente_Activo
        Persistente_Pasivo
        Programado
        BajoDemanda
    End Enum

    ''' <summary>
    ''' Estado sobre el que puede estar un Proceso.
    ''' </summary>
    <System.Serializable()> _
    Public Enum EEstadosProcesos
        ''' <summary>
        ''' Down is 0, so a process whose Estado was never set reads as Down.
        ''' </summary>
        Down
        Up
        Fail
    End Enum

    ''' <summary>
    ''' Define el tipo de cambio de configuración que se va a realizar
    ''' </summary>
    <System.Serializable()> _
  Public Enum EModosCambioConfiguracion
        ''' <summary>
        ''' Ninguno is 0 and is the value of an unset field.
        ''' </summary>
        Ninguno
        Sincrono
        Asincrono
        Forzado
    End Enum

End Namespace
