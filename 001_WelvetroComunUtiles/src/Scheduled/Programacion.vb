Namespace Scheduled

    ''' <summary>
    ''' Clase que agrupa programaciones para generar múltiples eventos, este tipo de programaciones se  suman
    ''' </summary>
    <Serializable>
    Public Class Programacion
        Inherits EventQueue 'Es una cola de eventos

        ''' <summary>
        ''' Starts an empty queue; items are added later with Add.
        ''' </summary>
        Sub New()
        End Sub

        ''' <summary>
        ''' Wraps an item that is already built, without going through a ConfigProgramacion.
        ''' </summary>
        Public Sub New(ByVal pobjProgramacion As IScheduledItem)
            Add(pobjProgramacion)
        End Sub

        ''' <summary>
        ''' Crea una programación a partir de una Programación definida por parámetros. Debe estar un establece.
        ''' Sólo crea un evento de programación.
        ''' </summary>
        Sub New(ByVal pobjConfigProgramacion As ConfigProgramacion)
            ' A single config takes the same path as a list, so both constructors build items the
            ' same way. A Nothing config is still added, and reading its type then throws
            ' NullReferenceException.
            Dim oListado As ConfigProgramacionCollection
            oListado = New ConfigProgramacionCollection
            oListado.Add(pobjConfigProgramacion)
            CreaProgramaciones(oListado)
        End Sub

        ''' <summary>
        ''' Crea las programaciones a partir de una lista de configuraciones definidas por parámetros.
        ''' </summary>
        Sub New(ByVal pListaConfigProgramaciones As ConfigProgramacionCollection)
            CreaProgramaciones(pListaConfigProgramaciones)
        End Sub

        ''' <summary>
        ''' Crea Programaciones a partir de una lista de configuraciones.
        ''' </summary>
        Private Sub CreaProgramaciones(ByVal pListaConfigProgramaciones As ConfigProgramacionCollection)
            ' A Nothing list leaves the queue empty instead of failing.
            If Not pListaConfigProgramaciones Is Nothing Then
                ' Each config adds one item, in list order, and all of them add up in the same
                ' queue.
                For Each oConfigActual As ConfigProgramacion In pListaConfigProgramaciones 'Recorremos la colección de programaciones.

                    ' A type that has no Case here adds nothing and raises no error.
                    Select Case oConfigActual.TipoProgramacion 'Se comprueba el tipo y se crea una nueva programación de la queue.
                        Case Welvetro.Comun.Utiles.Scheduled.ETipoProgramacion.PorIntervaloSimple
                            Add(CreaProgramacionEnUnIntervalo(oConfigActual.FechaHoraBase, oConfigActual.FechaHoraBaseIntervalo, oConfigActual.Iteraciones))
                        Case Welvetro.Comun.Utiles.Scheduled.ETipoProgramacion.EnUnafechaConcreta
                            Add(CreaProgramacionEnUnafechaConcreta(oConfigActual.FechaHoraBase))
                        Case Welvetro.Comun.Utiles.Scheduled.ETipoProgramacion.Mensualmente
                            Add(CreaProgramacionMensual(oConfigActual.FechaHoraBase))
                        Case Welvetro.Comun.Utiles.Scheduled.ETipoProgramacion.Diariamente
                            Add(CreaProgramacionDiaria(oConfigActual.FechaHoraBase))
                        Case Welvetro.Comun.Utiles.Scheduled.ETipoProgramacion.DiaSemana
                            Add(CreaProgramacionPorDiaSemana(oConfigActual.DiaSemana, oConfigActual.FechaHoraBase))
                        ' CadaHora reads Minutos as the minute past each hour, not as an interval.
                        Case Welvetro.Comun.Utiles.Scheduled.ETipoProgramacion.CadaHora
                            Add(CreaProgramacionPorHora(oConfigActual.Minutos))
                        Case Welvetro.Comun.Utiles.Scheduled.ETipoProgramacion.PorMinutos
                            Add(CreaProgramacionPorMinutos(oConfigActual.Minutos))
                        Case Welvetro.Comun.Utiles.Scheduled.ETipoProgramacion.PorSegundos
                            Add(CreaProgramacionPorSegundos(oConfigActual.Segundos))
                        Case Welvetro.Comun.Utiles.Scheduled.ETipoProgramacion.PorMiliSegundos
                            Add(CreaProgramacionPorMiliSegundos(oConfigActual.Milisegundos))

                    End Select

                Next

            End If
        End Sub

#Region "Creación de Programaciones"

        ''' <summary>
        ''' Crea una programación Por día de la semana
        ''' </summary>
        Public Shared Function CreaProgramacionPorDiaSemana(ByVal penuDiaSemana As DayOfWeek, ByVal pdatFechaHoraBase As Date) As ScheduledTime
            Dim oProgramacion As ScheduledTime
            Dim oHora As TimeSpan
            ' The day of the week becomes the days part of the offset, so Wednesday (3) at 14:30
            ' gives 3.14:30:00. Seconds of the base are dropped.
            oHora = New TimeSpan(penuDiaSemana, pdatFechaHoraBase.Hour, pdatFechaHoraBase.Minute, 0, 0)
            oProgramacion = New ScheduledTime(Welvetro.Comun.Utiles.Scheduled.ETipoProgramacion.DiaSemana, oHora)
            ' The inputs are written back into DatosProgramacion so the item carries the settings
            ' it was built from.
            With oProgramacion.DatosProgramacion
                .DiaSemana = penuDiaSemana
                .FechaHoraBase = pdatFechaHoraBase
            End With
            Return oProgramacion
        End Function

        ''' <summary>
        ''' Crea una programación cada hora en un minuto concreto.
        ''' </summary>
        Public Shared Function CreaProgramacionPorHora(ByVal pintMinuto As Integer) As ScheduledTime
            Dim oProgramacion As ScheduledTime
            ' The minute becomes an offset within the hour, so 15 gives 00:15:00 and 75 gives
            ' 01:15:00.
            oProgramacion = New ScheduledTime(EventTimeBase.Hourly, TimeSpan.FromMinutes(pintMinuto))
            With oProgramacion.DatosProgramacion
                .Minutos = pintMinuto
            End With
            Return oProgramacion
        End Function

        ''' <summary>
        ''' Crea una programación diaria- En un hora concreta
        ''' </summary>
        Public Shared Function CreaProgramacionDiaria(ByVal pdatFechaHoraBase As Date) As ScheduledTime
            Dim oProgramacion As ScheduledTime
            Dim oHora As TimeSpan
            ' Only hour and minute are kept, so a base of 08:45:30 gives 08:45:00. The date is not
            ' used for the offset.
            oHora = New TimeSpan(0, pdatFechaHoraBase.Hour, pdatFechaHoraBase.Minute, 0, 0)
            oProgramacion = New ScheduledTime(Welvetro.Comun.Utiles.Scheduled.ETipoProgramacion.Diariamente, oHora)
            With oProgramacion.DatosProgramacion
                .FechaHoraBase = pdatFechaHoraBase
            End With
            Return oProgramacion
        End Function

        ''' <summary>
        ''' Crea una programación mensual en un dia un hora y minuto concretos.
        ''' </summary>
        Public Shared Function CreaProgramacionMensual(ByVal pdatFechaHoraBase As Date) As ScheduledTime
            Dim oProgramacion As ScheduledTime
            Dim oHora As TimeSpan
            ' The day of the month becomes the days part, so the 15th at 09:00 gives 15.09:00:00.
            ' Month and year are not used for the offset.
            oHora = New TimeSpan(pdatFechaHoraBase.Day, pdatFechaHoraBase.Hour, pdatFechaHoraBase.Minute, 0, 0)
            oProgramacion = New ScheduledTime(Welvetro.Comun.Utiles.Scheduled.ETipoProgramacion.Mensualmente, oHora)
            With oProgramacion.DatosProgramacion
                .FechaHoraBase = pdatFechaHoraBase
            End With
            Return oProgramacion
        End Function

        ''' <summary>
        ''' Crea una programación por Minutos
        ''' </summary>
        Public Shared Function CreaProgramacionPorMinutos(ByVal pintMinutos As Integer) As ScheduledTime
            Dim oProgramacion As ScheduledTime
            Dim oHora As TimeSpan
            ' TimeSpan normalises overflow, so 90 minutes gives 01:30:00. A negative value gives a
            ' negative span.
            oHora = New TimeSpan(0, 0, pintMinutos, 0, 0)
            oProgramacion = New ScheduledTime(Welvetro.Comun.Utiles.Scheduled.ETipoProgramacion.PorMinutos, oHora)
            With oProgramacion.DatosProgramacion
                .Minutos = pintMinutos
            End With
            Return oProgramacion
        End Function

        ''' <summary>
        ''' Crea una programación por segundos
        ''' </summary>
        Public Shared Function CreaProgramacionPorSegundos(ByVal pintSegundos As Integer) As ScheduledTime
            Dim oProgramacion As ScheduledTime
            Dim oHora As TimeSpan
            ' Overflow normalises here too: 90 seconds gives 00:01:30.
            oHora = New TimeSpan(0, 0, 0, pintSegundos, 0)
            oProgramacion = New ScheduledTime(Welvetro.Comun.Utiles.Scheduled.ETipoProgramacion.PorSegundos, oHora)
            With oProgramacion.DatosProgramacion
                .Segundos = pintSegundos
            End With
            Return oProgramacion
        End Function

        ''' <summary>
        ''' Crea una programación por Milisegundos
        ''' </summary>
        Public Shared Function CreaProgramacionPorMiliSegundos(ByVal pintMiliSegundos As Integer) As ScheduledTime
            Dim oProgramacion As ScheduledTime
            Dim oHora As TimeSpan
            ' Overflow normalises here too: 1500 milliseconds gives 00:00:01.500.
            oHora = New TimeSpan(0, 0, 0, 0, pintMiliSegundos)
            oProgramacion = New ScheduledTime(Welvetro.Comun.Utiles.Scheduled.ETipoProgramacion.PorMiliSegundos, oHora)
            With oProgramacion.DatosProgramacion
                .Milisegundos = pintMiliSegundos
            End With
            Return oProgramacion
        End Function

        ''' <summary>
        ''' Crea una programación en una fecha concreta
        ''' </summary>
        Public Shared Function CreaProgramacionEnUnafechaConcreta(ByVal pdatFechaHoraBase As Date) As SingleEvent
            Dim oProgramacion As SingleEvent
            ' The full date and time, seconds included, are passed on unchanged.
            oProgramacion = New SingleEvent(pdatFechaHoraBase)
            With oProgramacion.DatosProgramacion
                .FechaHoraBase = pdatFechaHoraBase
            End With
            Return oProgramacion
        End Function

        ''' <summary>
        ''' Crea una programación de intervalo simple. A partir de unos datos base
        ''' </summary>
        ''' <param name="pdatFechaHoraBaseIntervalo">Intervalo de tiempo, en la definición toma valores de horas, minutos y segundos</param>
        Public Shared Function CreaProgramacionEnUnIntervalo(ByVal pdatFechaHoraBaseInicio As Date, ByVal pdatFechaHoraBaseIntervalo As Date, _
                                                             ByVal pintNumeroIteraciones As Integer) As SimpleInterval
            Dim oProgramacion As SimpleInterval
            Dim oHoraBaseIntervalo As TimeSpan
            ' Only the time of day of the interval date counts. 01:30:00 gives an interval of 1 h
            ' 30 min, and midnight gives TimeSpan.Zero.
            oHoraBaseIntervalo = New TimeSpan(0, pdatFechaHoraBaseIntervalo.Hour, _
                                              pdatFechaHoraBaseIntervalo.Minute, pdatFechaHoraBaseIntervalo.Second, 0)
            oProgramacion = New SimpleInterval(pdatFechaHoraBaseInicio, _
                                         oHoraBaseIntervalo, _
                                         pintNumeroIteraciones)
            With oProgramacion.DatosProgramacion
                .FechaHoraBase = pdatFechaHoraBaseInicio
                .FechaHoraBaseIntervalo = pdatFechaHoraBaseIntervalo
                .Iteraciones = pintNumeroIteraciones
            End With
            Return oProgramacion
        End Function

        ''' <summary>
        ''' Devuelve True si es una programación simple, es decir, está definada  basándose en el tiempo. (milisegundos,segundos,minutos)
        ''' </summary>
        Public Function EsProgramacionSimple() As Boolean
            ' This is True only when there is exactly one item whose type is PorMinutos,
            ' PorSegundos or PorMiliSegundos. A Nothing list or any other count gives False.
            If Not Me.Programaciones Is Nothing AndAlso _
                Me.Programaciones.Count = 1 Then  'Solo puede haber un elemento.

                ' A single item of any other type falls through to End Function, which returns the
                ' Boolean default, False.
                If Programaciones(0).DatosProgramacion.TipoProgramacion = ETipoProgramacion.PorMinutos OrElse
                    Programaciones(0).DatosProgramacion.TipoProgramacion = ETipoProgramacion.PorMiliSegundos OrElse
                    Programaciones(0).DatosProgramacion.TipoProgramacion = ETipoProgramacion.PorSegundos Then
                    Return True
                End If
            Else
                Return False
            End If
        End Function

#End Region

    End Class

End Namespace
