' Defines what a process exposes: its identity, type, state, configuration string, schedule and
' trace, a queue of requested actions, and callback slots for started, stopped, fallen, state and
' configuration notices. The callbacks are delegate-typed properties rather than events, so an
' implementer invokes whatever the caller stored in each property. Control goes through Arrancar,
' Parar, PararInmediato and Inicializa. State and configuration each have both a call that returns
' a value and a Begin call.
Imports Welvetro.Comun.Utiles.Log
Imports Welvetro.Comun.Utiles.Scheduled

Namespace Procesos
    ''' <summary>
    ''' Interface para un proceso del ESB
    ''' </summary>
    Public Interface IProceso

        ''' <summary>
        ''' Every callback delegate shares the same Sender and ProcesosEventArgs signature.
        ''' </summary>
        Delegate Sub ArrancadoEventHandler(ByVal Sender As Object, ByVal e As ProcesosEventArgs)
        Delegate Sub ParadoEventHandler(ByVal Sender As Object, ByVal e As ProcesosEventArgs)
        Delegate Sub CaidoEventHandler(ByVal Sender As Object, ByVal e As ProcesosEventArgs)
        Delegate Sub MiEstadoEventHandler(ByVal Sender As Object, ByVal e As ProcesosEventArgs)
        Delegate Sub MiConfiguracionEventHandler(ByVal Sender As Object, ByVal e As ProcesosEventArgs)

        ''' <summary>
        ''' Identificador numérico del proceso
        ''' </summary>
        Property IdProceso As System.Guid

        ''' <summary>
        ''' Identificador del proceso
        ''' </summary>
        Property Nombre As String

        ''' <summary>
        ''' Cola de acciones solicitadas al proceso
        ''' </summary>
        Property Acciones As Queue(Of EAccionesProcesos)

        ''' <summary>
        ''' Tipo de proceso
        ''' </summary>
        Property TipoProceso As ETipoProceso

        Property Estado As EEstadosProcesos

        Property Configuracion As String

        Property Programacion As Programacion

        Property Traza As Traza

        Property OnArrancado As ArrancadoEventHandler

        Property OnParado As ParadoEventHandler

        Property OnCaido As CaidoEventHandler

        Property OnMiestado As MiEstadoEventHandler

        Property OnMiConfiguracion As MiConfiguracionEventHandler

        Sub Parar()

        Sub PararInmediato()

        Sub Arrancar()

        Sub Inicializa(ByVal pstrXmlConfiguracion As String, ByVal pbolObtenerConfigdeBBDD As Boolean)

        Function DameEstado() As EEstadosProcesos
        ''' <summary>
        ''' Takes no arguments and returns nothing, unlike DameEstado; the same holds for the other
        ''' Begin methods.
        ''' </summary>
        Sub BeginDameEstado()

        Function DameConfiguracion() As String
        Sub BeginDameConfiguracion()

        Sub CambiaConfiguracion(ByVal pstrXmlConfiguracion As String)
        Sub BeginCambiaConfiguracion()

        Function ProcesaAcciones() As Boolean


    End Interface



End Namespace
