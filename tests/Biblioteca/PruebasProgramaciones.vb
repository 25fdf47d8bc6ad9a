Imports Welvetro.Comun.Utiles.Scheduled

''' <summary>
''' Programaciones: próximas ejecuciones de cada tipo. 2026-01-01 es jueves.
''' </summary>
Public Class PruebasProgramaciones

    ''' <summary>
    ''' Shared starting point at 9:00 on the Thursday named in the class summary.
    ''' </summary>
    Private Shared ReadOnly mdat09 As New Date(2026, 1, 1, 9, 0, 0)

    ''' <summary>
    ''' Collects into a new list the runs the schedule places between the two instants, so tests can
    ''' compare them as arrays.
    ''' </summary>
    Private Shared Function Eventos(ByVal pobjProgramacion As IScheduledItem, ByVal pdatInicio As Date, ByVal pdatFin As Date) As Date()
        Dim lst As New List(Of Date)
        pobjProgramacion.AddEventsInInterval(pdatInicio, pdatFin, lst)
        Return lst.ToArray()
    End Function

    <Fact>
    Public Sub UnaProgramacionDeConfiguracionesDiceSusProximasEjecuciones()
        Dim colConfig As New ConfigProgramacionCollection From {
            New ConfigProgramacion(ETipoProgramacion.Diariamente) With {.FechaHoraBase = New Date(2000, 1, 1, 8, 45, 30)},
            New ConfigProgramacion(ETipoProgramacion.CadaHora) With {.Minutos = 15}}
        ' The collection becomes a list schedule holding one sub-schedule per configuration.
        Dim objProgramacion As New Programacion(colConfig)
        Assert.Equal(2, objProgramacion.Programaciones.Count)
        Assert.Equal(ETipoProgramacion.ListaDeProgramaciones, objProgramacion.DatosProgramacion.TipoProgramacion)
        ' At 9:00 the daily run has already passed, while the hourly run at quarter past gives
        ' 9:15, the earlier of the two next runs.
        Assert.Equal(New Date(2026, 1, 1, 9, 15, 0), objProgramacion.NextRunTime(mdat09, False))
        ' Runs from both sub-schedules merge in time order: 8:15 and 9:15 from the hourly entry,
        ' and 8:45 from the daily one with its 30 seconds dropped.
        Assert.Equal({New Date(2026, 1, 1, 8, 15, 0), New Date(2026, 1, 1, 8, 45, 0), New Date(2026, 1, 1, 9, 15, 0)},
                     Eventos(objProgramacion, New Date(2026, 1, 1, 8, 0, 0), New Date(2026, 1, 1, 10, 0, 0)))
        ' A list of schedules is not simple; a single per-seconds schedule is.
        Assert.False(objProgramacion.EsProgramacionSimple())
        Assert.True(New Programacion(New ConfigProgramacion(ETipoProgramacion.PorSegundos) With {.Segundos = 5}).EsProgramacionSimple())
        Assert.Equal(5, New Programacion(New ConfigProgramacion(ETipoProgramacion.PorSegundos) With {.Segundos = 5}).Programaciones(0).DatosProgramacion.Segundos)
    End Sub

    <Fact>
    Public Sub DesplazamientoDeCadaTipo()
        ' Only the time of the base date counts. At 9:00 the 8:45 run has passed, so the next is
        ' the following day; an hour earlier it is still ahead the same day.
        Assert.Equal(New Date(2026, 1, 2, 8, 45, 0), Programacion.CreaProgramacionDiaria(New Date(2000, 1, 1, 8, 45, 0)).NextRunTime(mdat09, False))
        Assert.Equal(New Date(2026, 1, 1, 8, 45, 0), Programacion.CreaProgramacionDiaria(New Date(2000, 1, 1, 8, 45, 0)).NextRunTime(mdat09.AddHours(-1), False))
        ' The start is a Thursday, so Wednesday is six days ahead. For Thursday, the 14:30 slot is
        ' still ahead the same day.
        Assert.Equal(New Date(2026, 1, 7, 14, 30, 0), Programacion.CreaProgramacionPorDiaSemana(DayOfWeek.Wednesday, New Date(2000, 1, 1, 14, 30, 0)).NextRunTime(mdat09, False))
        Assert.Equal(New Date(2026, 1, 1, 14, 30, 0), Programacion.CreaProgramacionPorDiaSemana(DayOfWeek.Thursday, New Date(2000, 1, 1, 14, 30, 0)).NextRunTime(mdat09, False))
        ' An hourly offset of 75 minutes behaves like quarter past, so from 9:20 the next run is
        ' 10:15.
        Assert.Equal(New Date(2026, 1, 1, 10, 15, 0), Programacion.CreaProgramacionPorHora(75).NextRunTime(New Date(2026, 1, 1, 9, 20, 0), False))
        Assert.Equal({New Date(2026, 1, 1, 9, 15, 0), New Date(2026, 1, 1, 10, 15, 0), New Date(2026, 1, 1, 11, 15, 0)},
                     Eventos(Programacion.CreaProgramacionPorHora(15), mdat09, mdat09.AddHours(3)))
        ' The start instant itself is included and the end is excluded: from 9:00 to 10:00 every
        ' 15 minutes gives four runs, without 10:00.
        Assert.Equal({mdat09, mdat09.AddMinutes(15), mdat09.AddMinutes(30), mdat09.AddMinutes(45)},
                     Eventos(Programacion.CreaProgramacionPorMinutos(15), mdat09, mdat09.AddHours(1)))
        ' Runs land on multiples of the interval, so from 9:00:01 the next 5-second mark is
        ' 9:00:05, and likewise for milliseconds.
        Assert.Equal(mdat09.AddSeconds(5), Programacion.CreaProgramacionPorSegundos(5).NextRunTime(mdat09.AddSeconds(1), False))
        Assert.Equal(mdat09.AddMilliseconds(250), Programacion.CreaProgramacionPorMiliSegundos(250).NextRunTime(mdat09.AddMilliseconds(1), False))
        ' Un intervalo que no divide el día vuelve a empezar a medianoche
        Assert.Equal(New Date(2026, 1, 2), Programacion.CreaProgramacionPorMinutos(7 * 60).NextRunTime(New Date(2026, 1, 1, 22, 0, 0), False))
    End Sub

    <Fact>
    Public Sub InclusionDelInstanteDePartida()
        Dim objHora As ScheduledTime = Programacion.CreaProgramacionPorHora(15)
        ' The boolean decides whether the given instant itself may be returned. At exactly 9:15,
        ' True gives 9:15 and False gives the following hour's 10:15.
        Assert.Equal(mdat09.AddMinutes(15), objHora.NextRunTime(mdat09.AddMinutes(15), True))
        Assert.Equal(mdat09.AddMinutes(75), objHora.NextRunTime(mdat09.AddMinutes(15), False))
        Dim objUnaVez As SingleEvent = Programacion.CreaProgramacionEnUnafechaConcreta(New Date(2026, 3, 10, 12, 0, 30))
        Assert.Equal(New Date(2026, 3, 10, 12, 0, 30), objUnaVez.NextRunTime(New Date(2026, 3, 10, 12, 0, 30), True))
        ' Asked strictly after its only instant, a single event has no next run, shown as
        ' Date.MaxValue.
        Assert.Equal(Date.MaxValue, objUnaVez.NextRunTime(New Date(2026, 3, 10, 12, 0, 30), False))
        Assert.Equal(ETipoProgramacion.EnUnafechaConcreta, objUnaVez.DatosProgramacion.TipoProgramacion)
    End Sub

    <Fact>
    Public Sub MensualSaltaLosMesesSinEseDia()
        ' Only the day of the month and the time of the base date count. Strictly after the 15th
        ' at 9:00, the next run is a month later.
        Dim objMensual As ScheduledTime = Programacion.CreaProgramacionMensual(New Date(2000, 1, 15, 9, 0, 0))
        Assert.Equal(New Date(2026, 1, 15, 9, 0, 0), objMensual.NextRunTime(New Date(2026, 1, 1), False))
        Assert.Equal(New Date(2026, 2, 15, 9, 0, 0), objMensual.NextRunTime(New Date(2026, 1, 15, 9, 0, 0), False))
        Dim objDia31 As ScheduledTime = Programacion.CreaProgramacionMensual(New Date(2000, 1, 31, 9, 0, 0))
        ' From the start of February, which has no 31st, the next run moves to the 31st of the
        ' following month.
        Assert.Equal(New Date(2026, 3, 31, 9, 0, 0), objDia31.NextRunTime(New Date(2026, 2, 1), False))
    End Sub

    <Fact>
    Public Sub IntervaloSimpleTerminaTrasSusIteraciones()
        ' Starts at 10:00, steps by the time part of the second date (one hour thirty), and runs
        ' three times: 10:00, 11:30 and 13:00.
        Dim objIntervalo As SimpleInterval = Programacion.CreaProgramacionEnUnIntervalo(New Date(2026, 1, 1, 10, 0, 0), New Date(2000, 1, 1, 1, 30, 0), 3)
        Assert.Equal({New Date(2026, 1, 1, 10, 0, 0), New Date(2026, 1, 1, 11, 30, 0), New Date(2026, 1, 1, 13, 0, 0)},
                     Eventos(objIntervalo, New Date(2026, 1, 1), New Date(2026, 1, 2)))
        Assert.Equal(New Date(2026, 1, 1, 11, 30, 0), objIntervalo.NextRunTime(New Date(2026, 1, 1, 10, 0, 1), False))
        ' Once the third run has passed, no further run remains.
        Assert.Equal(Date.MaxValue, objIntervalo.NextRunTime(New Date(2026, 1, 1, 13, 0, 0), False))
    End Sub

    <Fact>
    Public Sub ProgramacionesQueNuncaSeEjecutan()
        ' A zero or negative step, zero iterations, a zero-length interval and an empty
        ' Programacion all never run. NextRunTime returns Date.MaxValue even with the start
        ' included, and no runs are collected.
        Assert.Equal(Date.MaxValue, Programacion.CreaProgramacionPorMinutos(0).NextRunTime(mdat09, True))
        Assert.Equal(Date.MaxValue, Programacion.CreaProgramacionPorSegundos(-5).NextRunTime(mdat09, True))
        Assert.Equal(Date.MaxValue, Programacion.CreaProgramacionEnUnIntervalo(mdat09, New Date(2000, 1, 1, 1, 0, 0), 0).NextRunTime(mdat09, True))
        Assert.Equal(Date.MaxValue, Programacion.CreaProgramacionEnUnIntervalo(mdat09, New Date(2000, 1, 1), 5).NextRunTime(mdat09, True))
        Assert.Equal(Date.MaxValue, New Programacion().NextRunTime(mdat09, True))
        Assert.Empty(Eventos(Programacion.CreaProgramacionPorMinutos(0), mdat09, mdat09.AddDays(1)))
    End Sub

End Class
