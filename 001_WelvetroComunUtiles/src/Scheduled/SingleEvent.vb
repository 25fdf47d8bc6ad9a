Namespace Scheduled

    ''' <summary>
    ''' Programación que se ejecuta una sola vez, en una fecha y hora concretas.
    ''' </summary>
    <Serializable>
    Public Class SingleEvent
        Implements IScheduledItem

        Private mdatFechaHora As Date
        Private mobjDatosProgramacion As New ConfigProgramacion(ETipoProgramacion.EnUnafechaConcreta)

        Public Sub New(ByVal pdatFechaHora As Date)
            mdatFechaHora = pdatFechaHora
        End Sub

        Public ReadOnly Property DatosProgramacion As ConfigProgramacion Implements IScheduledItem.DatosProgramacion
            Get
                Return mobjDatosProgramacion
            End Get
        End Property

        Public Sub AddEventsInInterval(ByVal Begin As Date, ByVal [End] As Date, ByVal List As List(Of Date)) Implements IScheduledItem.AddEventsInInterval
            ' AgregaEventos calls NextRunTime(Begin, True) and then NextRunTime(that date, False),
            ' which is Date.MaxValue here, so at most one date is added, and only when it lies in
            ' [Begin, End).
            EventQueue.AgregaEventos(Me, Begin, [End], List)
        End Sub

        Public Function NextRunTime(ByVal time As Date, ByVal IncludeStartTime As Boolean) As Date Implements IScheduledItem.NextRunTime
            ' A time equal to the event counts only with IncludeStartTime; e.g. an event at 10:00
            ' queried at 10:00 with False, or at any later time, gives Date.MaxValue.
            If mdatFechaHora > time OrElse (IncludeStartTime AndAlso mdatFechaHora = time) Then
                Return mdatFechaHora
            End If
            Return Date.MaxValue
        End Function

    End Class

End Namespace
