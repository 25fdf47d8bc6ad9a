Namespace Scheduled

    ''' <summary>
    ''' Programación que se ejecuta desde una fecha de inicio cada intervalo, el número de iteraciones indicado.
    ''' </summary>
    <Serializable>
    Public Class SimpleInterval
        Implements IScheduledItem

        Private mdatInicio As Date
        Private mobjIntervalo As TimeSpan
        Private mintIteraciones As Integer
        Private mobjDatosProgramacion As New ConfigProgramacion(ETipoProgramacion.PorIntervaloSimple)

        Public Sub New(ByVal pdatInicio As Date, ByVal pobjIntervalo As TimeSpan, ByVal pintIteraciones As Integer)
            mdatInicio = pdatInicio
            mobjIntervalo = pobjIntervalo
            mintIteraciones = pintIteraciones
        End Sub

        Public ReadOnly Property DatosProgramacion As ConfigProgramacion Implements IScheduledItem.DatosProgramacion
            Get
                Return mobjDatosProgramacion
            End Get
        End Property

        Public Sub AddEventsInInterval(ByVal Begin As Date, ByVal [End] As Date, ByVal List As List(Of Date)) Implements IScheduledItem.AddEventsInInterval
            EventQueue.AgregaEventos(Me, Begin, [End], List)
        End Sub

        ''' <summary>
        ''' Sin iteraciones o con un intervalo de cero o menos no se ejecuta nunca.
        ''' </summary>
        Public Function NextRunTime(ByVal time As Date, ByVal IncludeStartTime As Boolean) As Date Implements IScheduledItem.NextRunTime
            If mintIteraciones <= 0 OrElse mobjIntervalo <= TimeSpan.Zero Then
                Return Date.MaxValue
            End If
            Dim lngIteracion As Long = 0
            If time >= mdatInicio Then
                'Primera iteración que no es anterior a time
                lngIteracion = ((time - mdatInicio).Ticks + mobjIntervalo.Ticks - 1) \ mobjIntervalo.Ticks
                If Not IncludeStartTime AndAlso mdatInicio.AddTicks(lngIteracion * mobjIntervalo.Ticks) = time Then
                    lngIteracion += 1
                End If
            End If
            If lngIteracion >= mintIteraciones Then
                Return Date.MaxValue
            End If
            Return mdatInicio.AddTicks(lngIteracion * mobjIntervalo.Ticks)
        End Function

    End Class

End Namespace
