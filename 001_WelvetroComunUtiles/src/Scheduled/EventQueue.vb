Namespace Scheduled

    ''' <summary>
    ''' Cola de programaciones: sus eventos son los de todos sus elementos juntos.
    ''' </summary>
    <Serializable>
    Public Class EventQueue
        Implements IScheduledItem

        Private mListaProgramaciones As New List(Of IScheduledItem)
        Private mobjDatosProgramacion As New ConfigProgramacion(ETipoProgramacion.ListaDeProgramaciones)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Programaciones añadidas, en el orden en que se añadieron.
        ''' </summary>
        Public ReadOnly Property Programaciones As List(Of IScheduledItem)
            Get
                Return mListaProgramaciones
            End Get
        End Property

        Public ReadOnly Property DatosProgramacion As ConfigProgramacion Implements IScheduledItem.DatosProgramacion
            Get
                Return mobjDatosProgramacion
            End Get
        End Property

        Public Sub Add(ByVal pobjProgramacion As IScheduledItem)
            mListaProgramaciones.Add(pobjProgramacion)
        End Sub

        ''' <summary>
        ''' Añade los eventos de cada programación entre Begin (incluido) y End (excluido), ordenados por fecha.
        ''' </summary>
        Public Sub AddEventsInInterval(ByVal Begin As Date, ByVal [End] As Date, ByVal List As List(Of Date)) Implements IScheduledItem.AddEventsInInterval
            Dim lstEventos As New List(Of Date)
            For Each oProgramacion As IScheduledItem In mListaProgramaciones
                oProgramacion.AddEventsInInterval(Begin, [End], lstEventos)
            Next
            lstEventos.Sort()
            List.AddRange(lstEventos)
        End Sub

        ''' <summary>
        ''' La ejecución más próxima de todas las programaciones; Date.MaxValue si ninguna se ejecuta.
        ''' </summary>
        Public Function NextRunTime(ByVal time As Date, ByVal IncludeStartTime As Boolean) As Date Implements IScheduledItem.NextRunTime
            Dim datSiguiente As Date = Date.MaxValue
            For Each oProgramacion As IScheduledItem In mListaProgramaciones
                Dim datActual As Date = oProgramacion.NextRunTime(time, IncludeStartTime)
                If datActual < datSiguiente Then
                    datSiguiente = datActual
                End If
            Next
            Return datSiguiente
        End Function

        ''' <summary>
        ''' Añade a la lista cada ejecución de una programación entre Begin (incluido) y End (excluido).
        ''' </summary>
        Friend Shared Sub AgregaEventos(ByVal pobjProgramacion As IScheduledItem, ByVal Begin As Date, ByVal [End] As Date, ByVal List As List(Of Date))
            Dim datEvento As Date = pobjProgramacion.NextRunTime(Begin, True)
            While datEvento < [End]
                List.Add(datEvento)
                datEvento = pobjProgramacion.NextRunTime(datEvento, False)
            End While
        End Sub

    End Class

End Namespace
