' Holds the settings of one task schedule so they can be stored as XML in application settings and
' edited as an expandable object in a property grid. TipoProgramacion decides which other values
' count: Programacion.CreaProgramaciones reads it and passes on only the fields that type uses,
' turning them into a TimeSpan or dates for one schedule item. Fields the chosen type does not use
' are kept but ignored, and an entry whose type matches no case adds nothing.
' ConfigProgramacionCollection is a plain list of these settings, and Programacion turns each
' entry into its own item.
Namespace Scheduled
    ''' <summary>
    ''' Configruación de una programación de de tareas.
    ''' </summary>
    <Serializable, System.Configuration.SettingsSerializeAs(System.Configuration.SettingsSerializeAs.Xml)>
    <System.ComponentModel.Description("Expandir para ver las opciones.")>
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
    Public Class ConfigProgramacion

        Private menuTipoProgramacion As ETipoProgramacion
        ''' <summary>
        ''' Its numeric value (Sunday 0 to Saturday 6) becomes the day count of the weekly TimeSpan,
        ''' so Wednesday with a base time of 14:30 gives 3.14:30:00; it defaults to Sunday.
        ''' </summary>
        Private menuDiaSemana As DayOfWeek
        Private mdatFechaHoraBase As Date
        ''' <summary>
        ''' Only its hour, minute and second form the interval length and the date is dropped, so
        ''' 01:30:00 gives a 90-minute interval and no interval can reach 24 hours.
        ''' </summary>
        Private mdatFechaHoraBaseIntervalo As Date
        ''' <summary>
        ''' Serves two types: for PorMinutos it is the repeat interval, and for CadaHora it is the
        ''' minute past each hour.
        ''' </summary>
        Private mintMinutos As Integer
        Private mintSegundos As Integer
        Private mintMiliSegundos As Integer
        ''' <summary>
        ''' Read only for PorIntervaloSimple, as the number of times the interval repeats.
        ''' </summary>
        Private mintIteraciones As Integer

        Sub New()
            mdatFechaHoraBase = Date.Now
            mdatFechaHoraBaseIntervalo = Date.Now
        End Sub

        Sub New(ByVal penuTipoProgramacion As ETipoProgramacion)
            ' Does not chain to the parameterless constructor, so both base dates keep
            ' Date.MinValue until they are set.
            TipoProgramacion = penuTipoProgramacion
        End Sub

        <System.ComponentModel.DisplayName("Número de iteraciones")>
        <System.ComponentModel.Description("Número de veces que se ejecutará una programación de tipo [Intervalo Simple].")>
        Public Property Iteraciones As Integer
            Get
                Return mintIteraciones
            End Get
            Set(ByVal value As Integer)
                mintIteraciones = value
            End Set
        End Property

        <System.ComponentModel.DisplayName("Intervalo de Milisegundos")>
        <System.ComponentModel.Description("El tiempo en milisegundos de cada iteración de programación. Solo se debe rellenar si el Tipo Programacion es [PorMiliSegundos] ")>
        Public Property Milisegundos As Integer
            Get
                Return mintMiliSegundos
            End Get
            Set(ByVal value As Integer)
                mintMiliSegundos = value
            End Set
        End Property

        <System.ComponentModel.DisplayName("Intervalo de Segundos")>
        <System.ComponentModel.Description("El tiempo en segundos de cada iteración de programación. Solo se debe rellenar si el Tipo Programacion es [PorSegundos] ")>
        Public Property Segundos As Integer
            Get
                Return mintSegundos
            End Get
            Set(ByVal value As Integer)
                mintSegundos = value
            End Set
        End Property

        <System.ComponentModel.DisplayName("Intervalo de Minutos")>
        <System.ComponentModel.Description("El tiempo en Minutos de cada iteración de programación. Solo se debe rellenar si el Tipo Programacion es [PorMinutos] ")>
        Public Property Minutos As Integer
            Get
                Return mintMinutos
            End Get
            Set(ByVal value As Integer)
                mintMinutos = value
            End Set
        End Property

        <System.ComponentModel.DisplayName("Hora base intervalo")>
        <System.ComponentModel.Description("Hora base intervalo, y la fecha se desprecia. Para una programación del tipo [IntervaloSimple]. Dependiendo de como se rellene la hora y minuto y segundo , esta se ejecutará y el número de veces indicado en iteraciones")>
        Public Property FechaHoraBaseIntervalo As Date
            Get
                Return mdatFechaHoraBaseIntervalo
            End Get
            Set(ByVal value As Date)
                mdatFechaHoraBaseIntervalo = value
            End Set
        End Property

        ''' <summary>
        ''' Each type reads a different part: Diariamente takes hour and minute, and Mensualmente
        ''' adds the day of the month (the 15th at 08:05 gives 15.08:05:00). EnUnafechaConcreta and
        ''' PorIntervaloSimple pass the full date on. Seconds are dropped for the daily, weekly and
        ''' monthly types.
        ''' </summary>
        <System.ComponentModel.DisplayName("Fecha y hora base de partida")>
        <System.ComponentModel.Description("Fecha base para las programaciones mensuales o de días del mes en concreto. Solo se debe rellenar si el Tipo Programacion es [Diariamente,DiaSemana ,Mensualmente,EnUnafechaConcreta,IntervaloSimple] ")>
        Public Property FechaHoraBase As Date
            Get
                Return mdatFechaHoraBase
            End Get
            Set(ByVal value As Date)
                mdatFechaHoraBase = value
            End Set
        End Property

        <System.ComponentModel.DisplayName("Tipo de programación")>
        <System.ComponentModel.Description("Tipo de programción que se va a establecer. Según el tipo de programción seleccionado se deberán rellenar el resto de propiedades")>
        Public Property TipoProgramacion As ETipoProgramacion
            Get
                Return menuTipoProgramacion
            End Get
            Set(ByVal value As ETipoProgramacion)
                menuTipoProgramacion = value
            End Set
        End Property

        <System.ComponentModel.DisplayName("Dia de la semana")>
        <System.ComponentModel.Description("Día de la semana que se ejecutará la programación. Necesita de la fecha base para establecer la hora.")>
        Public Property DiaSemana As DayOfWeek
            Get
                Return menuDiaSemana
            End Get
            Set(ByVal value As DayOfWeek)
                menuDiaSemana = value
            End Set
        End Property

        ''' <summary>
        ''' The ExpandableObjectConverter shows this fixed text as the collapsed value in a property
        ''' grid, whatever the settings hold.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "Programación"
        End Function
    End Class

    ''' <summary>
    ''' Lista de Configuraciones.
    ''' </summary>
    <Serializable, System.Configuration.SettingsSerializeAs(System.Configuration.SettingsSerializeAs.Xml)>
    Public Class ConfigProgramacionCollection
        Inherits List(Of ConfigProgramacion)

    End Class

End Namespace
