Namespace Scheduled

    ''' <summary>
    ''' Members are stored by name in XML, so renaming one breaks saved XML; reordering changes
    ''' stored numbers.
    ''' </summary>
    <System.Serializable()> _
    Public Enum ETipoProgramacion
        ''' <summary>
        ''' PorMiliSegundos is 0, so an unset field reads as millisecond scheduling rather than a
        ''' none value.
        ''' </summary>
        PorMiliSegundos
        PorSegundos
        PorMinutos
        CadaHora
        Diariamente
        DiaSemana
        Mensualmente
        PorIntervaloSimple
        EnUnafechaConcreta
        IntervalosVariables
        ListaDeProgramaciones
    End Enum

    '''<summary>
    ''' Type of Event time base
    ''' </summary>
    Public Enum EventTimeBase
        ''' <summary>
        ''' Event occurs every interval specifield in miliseconds
        ''' </summary>
        ByMiliSecond
        ''' <summary>
        ''' Event occurs every interval specifield in seconds
        ''' </summary>
        BySecond
        ''' <summary>
        ''' Event occurs every interval specifield in minutes
        ''' </summary>
        ByMinute
        ''' <summary>
        ''' Event occurs every interval specifield in hours
        ''' </summary>
        Hourly
        ''' <summary>
        ''' Event occurs every interval specifield in days
        ''' </summary>
        Daily
        ''' <summary>
        ''' Event occurs every interval specifield in weeks
        ''' </summary>
        Weekly
        ''' <summary>
        ''' Event occurs every interval specifield in months
        ''' </summary>
        Monthly
    End Enum


End Namespace
