Namespace Scheduled

    ''' <summary>
    ''' Elemento programado capaz de calcular sus siguientes ejecuciones
    ''' </summary>
    Public Interface IScheduledItem

        ReadOnly Property DatosProgramacion As ConfigProgramacion

        ''' <summary>
        ''' The caller supplies the list; matching times are appended to it and nothing is returned.
        ''' </summary>
        Sub AddEventsInInterval(ByVal Begin As DateTime, ByVal [End] As DateTime, ByVal List As List(Of DateTime))

        Function NextRunTime(ByVal time As DateTime, ByVal IncludeStartTime As Boolean) As DateTime

    End Interface

End Namespace
