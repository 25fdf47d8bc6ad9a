Namespace Scheduled

    ''' <summary>
    ''' Programación periódica. El desplazamiento se lee según el tipo: minuto de cada hora (CadaHora),
    ''' hora del día (Diariamente), día de la semana y hora (DiaSemana), día del mes y hora (Mensualmente),
    ''' o intervalo contado desde la medianoche (PorMinutos, PorSegundos, PorMiliSegundos).
    ''' </summary>
    <Serializable>
    Public Class ScheduledTime
        Implements IScheduledItem

        Private mobjDesplazamiento As TimeSpan
        Private mobjDatosProgramacion As ConfigProgramacion

        Public Sub New(ByVal penuTipoProgramacion As ETipoProgramacion, ByVal pobjDesplazamiento As TimeSpan)
            mobjDatosProgramacion = New ConfigProgramacion(penuTipoProgramacion)
            mobjDesplazamiento = pobjDesplazamiento
        End Sub

        ''' <summary>
        ''' Los valores de EventTimeBase coinciden con los de ETipoProgramacion (Hourly es CadaHora).
        ''' </summary>
        Public Sub New(ByVal penuBase As EventTimeBase, ByVal pobjDesplazamiento As TimeSpan)
            Me.New(CType(penuBase, ETipoProgramacion), pobjDesplazamiento)
        End Sub

        Public ReadOnly Property DatosProgramacion As ConfigProgramacion Implements IScheduledItem.DatosProgramacion
            Get
                Return mobjDatosProgramacion
            End Get
        End Property

        Public Sub AddEventsInInterval(ByVal Begin As Date, ByVal [End] As Date, ByVal List As List(Of Date)) Implements IScheduledItem.AddEventsInInterval
            EventQueue.AgregaEventos(Me, Begin, [End], List)
        End Sub

        Public Function NextRunTime(ByVal time As Date, ByVal IncludeStartTime As Boolean) As Date Implements IScheduledItem.NextRunTime
            Select Case mobjDatosProgramacion.TipoProgramacion
                Case ETipoProgramacion.PorMinutos, ETipoProgramacion.PorSegundos, ETipoProgramacion.PorMiliSegundos
                    If mobjDesplazamiento <= TimeSpan.Zero Then
                        Return Date.MaxValue
                    End If
                    'Cada intervalo desde la medianoche; el día siguiente vuelve a empezar a medianoche
                    Dim datSiguiente As Date = SiguienteEnPeriodo(time.Date, mobjDesplazamiento, TimeSpan.Zero, time, IncludeStartTime)
                    Return If(datSiguiente > time.Date.AddDays(1), time.Date.AddDays(1), datSiguiente)
                Case ETipoProgramacion.CadaHora
                    Return SiguienteEnPeriodo(time.Date.AddHours(time.Hour), TimeSpan.FromHours(1), mobjDesplazamiento, time, IncludeStartTime)
                Case ETipoProgramacion.Diariamente
                    Return SiguienteEnPeriodo(time.Date, TimeSpan.FromDays(1), mobjDesplazamiento, time, IncludeStartTime)
                Case ETipoProgramacion.DiaSemana
                    Return SiguienteEnPeriodo(time.Date.AddDays(-time.DayOfWeek), TimeSpan.FromDays(7), mobjDesplazamiento, time, IncludeStartTime)
                Case ETipoProgramacion.Mensualmente
                    Return SiguienteMensual(time, IncludeStartTime)
            End Select
            Return Date.MaxValue
        End Function

        ''' <summary>
        ''' Primera fecha base + desplazamiento + n periodos que sea posterior a time (o igual, si se incluye).
        ''' </summary>
        Private Shared Function SiguienteEnPeriodo(ByVal pdatBase As Date, ByVal pobjPeriodo As TimeSpan, ByVal pobjDesplazamiento As TimeSpan,
                                                   ByVal time As Date, ByVal IncludeStartTime As Boolean) As Date
            Dim datSiguiente As Date = pdatBase.AddTicks(pobjDesplazamiento.Ticks Mod pobjPeriodo.Ticks)
            If datSiguiente < time Then
                datSiguiente = datSiguiente.AddTicks(((time - datSiguiente).Ticks \ pobjPeriodo.Ticks) * pobjPeriodo.Ticks)
            End If
            While datSiguiente < time OrElse (datSiguiente = time AndAlso Not IncludeStartTime)
                datSiguiente = datSiguiente.Add(pobjPeriodo)
            End While
            Return datSiguiente
        End Function

        ''' <summary>
        ''' Los días del desplazamiento son el día del mes; los meses que no tienen ese día se saltan.
        ''' </summary>
        Private Function SiguienteMensual(ByVal time As Date, ByVal IncludeStartTime As Boolean) As Date
            Dim intDia As Integer = mobjDesplazamiento.Days
            Dim datMes As New Date(time.Year, time.Month, 1)
            If intDia < 1 OrElse intDia > 31 Then
                Return Date.MaxValue
            End If
            'En 12 meses siempre hay uno con el día pedido
            For intMes As Integer = 0 To 12
                If intDia <= Date.DaysInMonth(datMes.Year, datMes.Month) Then
                    Dim datSiguiente As Date = datMes.AddDays(intDia - 1).Add(mobjDesplazamiento - TimeSpan.FromDays(intDia))
                    If datSiguiente > time OrElse (datSiguiente = time AndAlso IncludeStartTime) Then
                        Return datSiguiente
                    End If
                End If
                datMes = datMes.AddMonths(1)
            Next
            Return Date.MaxValue
        End Function

    End Class

End Namespace
