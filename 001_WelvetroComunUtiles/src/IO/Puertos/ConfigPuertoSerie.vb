' Holds the settings for one serial port connection, each with a default value. The type converter
' and the display and description attributes let a property grid show it as one expandable node.
' The text encoding is kept in two fields that must agree: an Encoding object, which the XML
' serializer skips and the grid hides, and an ECodificaciones value, which is serialized and
' shown. Setting either one recomputes the other through DameEncoding or DameCodEncoding. XML
' conversion goes in both directions through one shared serializer instance.
Imports System.Text
Imports System.Xml.Serialization

Namespace IO.Puertos

#Region " Clase de configuracion de puerto serie "

    ''' <summary>
    ''' ExpandableObjectConverter makes the grid list the public properties as child rows, and
    ''' ToString supplies the text of the collapsed row.
    ''' </summary>
    <Serializable(), _
     System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), _
     System.ComponentModel.Description("Expandir para ver las opciones.")> _
    Public Class ConfigPuertoSerie

#Region " Enums "

        ''' <summary>
        ''' Each named member matches a static Encoding property of the same name. Default maps to
        ''' Encoding.Default and also serves as the fallback when an Encoding object matches none of
        ''' the others.
        ''' </summary>
        Public Enum ECodificaciones
            [Default]
            ASCII
            UTF7
            UTF8
            Unicode
            BigEndianUnicode
            UTF32
        End Enum

#End Region

#Region " Propiedades "

        ''' <summary>
        ''' The initial values below are what a new instance, or XML that omits an element, ends up
        ''' with. They are COM1, 1200 baud, even parity, eight data bits and hardware flow control.
        ''' </summary>
        Private mstrNombrePuerto As String = "COM1"
        Private mintBaudios As Integer = 1200
        Private menuParidad As PuertoSerie.EParidad = PuertoSerie.EParidad.Par
        Private menuBitsDatos As PuertoSerie.EBitsDatos = PuertoSerie.EBitsDatos.OCHO
        Private menuBitParada As System.IO.Ports.StopBits = System.IO.Ports.StopBits.None
        Private menuControlFlujo As PuertoSerie.EControlFlujo = PuertoSerie.EControlFlujo.Hardware
        ''' <summary>
        ''' The read and write timeouts are in milliseconds, as the property descriptions state.
        ''' </summary>
        Private mintTimeOutLectura As Integer = 2000
        Private mintTimeOutEscritura As Integer = 2000
        ''' <summary>
        ''' Per its description, this is the interval in milliseconds between checks of the input
        ''' buffer. It is separate from the read timeout above.
        ''' </summary>
        Private mintTiempoLectura As Integer = 1000
        Private mintBufferEntrada As Integer = 1024000
        ''' <summary>
        ''' This enum field and mobjEncoding must describe the same encoding. Their defaults, ASCII
        ''' and Encoding.ASCII, already agree.
        ''' </summary>
        Private menuCodificacion As ECodificaciones = ECodificaciones.ASCII
        Private mobjEncoding As Encoding = Encoding.ASCII
        ''' <summary>
        ''' The three control-line flags are only stored here. Any check of CTS, CD or DSR before
        ''' sending is done by the code that reads this configuration.
        ''' </summary>
        Private mbolControlDeCTS As Boolean = False
        Private mbolControlDeCD As Boolean = False
        Private mbolControlDeDSR As Boolean = False


        ''' <summary>
        ''' Nombre de puerto serie
        ''' </summary>
        <System.ComponentModel.DisplayName("Nombre de puerto de serie"), _
        System.ComponentModel.Description("Nombre de puerto de serie de la máquina"), _
        System.ComponentModel.DefaultValue(GetType(String), "COM1")> _
        Public Property NombrePuerto() As String
            Get
                Return mstrNombrePuerto
            End Get
            Set(ByVal value As String)
                mstrNombrePuerto = value
            End Set
        End Property

        ''' <summary>
        ''' Baudios del puerto serie
        ''' </summary>
        <System.ComponentModel.DisplayName("Bauidos"), _
        System.ComponentModel.Description("Velocidad en baudios")> _
        Public Property Baudios() As Integer
            Get
                Return mintBaudios
            End Get
            Set(ByVal value As Integer)
                mintBaudios = value
            End Set
        End Property

        ''' <summary>
        ''' Paridad del puerto serie
        ''' </summary>
        <System.ComponentModel.DisplayName("Paridad"), _
        System.ComponentModel.Description("Paridad")> _
        Public Property Paridad() As PuertoSerie.EParidad
            Get
                Return menuParidad
            End Get
            Set(ByVal value As PuertoSerie.EParidad)
                menuParidad = value
            End Set
        End Property

        ''' <summary>
        ''' Bits de datos del puerto serie
        ''' </summary>
        <System.ComponentModel.DisplayName("Bits de datos"), _
        System.ComponentModel.Description("Bits de datos")> _
        Public Property BitsDatos() As PuertoSerie.EBitsDatos
            Get
                Return menuBitsDatos
            End Get
            Set(ByVal value As PuertoSerie.EBitsDatos)
                menuBitsDatos = value
            End Set
        End Property

        ''' <summary>
        ''' BitsParada  del puerto serie
        ''' </summary>
        <System.ComponentModel.Description("Bits de parada"), _
        System.ComponentModel.DisplayName("Bits de parada")> _
        Public Property BitsParada() As System.IO.Ports.StopBits
            Get
                Return menuBitParada
            End Get
            Set(ByVal value As System.IO.Ports.StopBits)
                menuBitParada = value
            End Set
        End Property

        ''' <summary>
        ''' Bits de Control de flujo del puerto serie
        ''' </summary>
        <System.ComponentModel.Description("Control de flujo"), _
        System.ComponentModel.DisplayName("Control de flujo")> _
        Public Property ControlFlujo() As PuertoSerie.EControlFlujo
            Get
                Return menuControlFlujo
            End Get
            Set(ByVal value As PuertoSerie.EControlFlujo)
                menuControlFlujo = value
            End Set
        End Property

        ''' <summary>
        ''' Numero de milisegundos de timeOut de lectura
        ''' </summary>
        <System.ComponentModel.Description("Obtiene o establece el número de milisegundos que transcurren antes de que se agote el tiempo de espera si una operacion de lectura no finaliza"), _
        System.ComponentModel.DisplayName("TimeOut de lectura")> _
        Public Property TimeOutLectura() As Integer
            Get
                Return mintTimeOutLectura
            End Get
            Set(ByVal value As Integer)
                mintTimeOutLectura = value
            End Set
        End Property

        ''' <summary>
        ''' Numero de milisegundos de timeOut de escritura
        ''' </summary>
        <System.ComponentModel.Description("Obtiene o establece el número de milisegundos que transcurren antes de que se agote el tiempo de espera si una operacion de escritura no finaliza"), _
        System.ComponentModel.DisplayName("TimeOut de Escritura")> _
        Public Property TimeOutEscritura() As Integer
            Get
                Return mintTimeOutEscritura
            End Get
            Set(ByVal value As Integer)
                mintTimeOutEscritura = value
            End Set
        End Property

        ''' <summary>
        ''' Numero de milisegundos de tiempo de chequeo de lectura
        ''' </summary>
        <System.ComponentModel.Description("Obtiene o establece el número de milisegundos de revisión del buffer de entrada"), _
        System.ComponentModel.DisplayName("Tiempo de lectura")> _
        Public Property TiempoLectura() As Integer
            Get
                Return mintTiempoLectura
            End Get
            Set(ByVal value As Integer)
                mintTiempoLectura = value
            End Set
        End Property


        ''' <summary>
        ''' Devuelve la codificación
        ''' </summary>
        <System.ComponentModel.Description("Tipo de codificación del texto"), _
        System.Xml.Serialization.XmlIgnore(), _
        System.ComponentModel.DisplayName("Codificación"), _
        System.ComponentModel.Browsable(False)> _
        Public Property Codificacion() As Encoding
            Get
                Return mobjEncoding
            End Get
            Set(ByVal value As Encoding)
                ' The Encoding object must be stored before DameCodEncoding runs, because that
                ' function reads mobjEncoding. Passing Nothing ends with Encoding.Default and
                ' ECodificaciones.Default.
                mobjEncoding = value
                menuCodificacion = DameCodEncoding()
            End Set
        End Property


        ''' <summary>
        ''' This is the serialized and grid-visible form of the encoding. On deserialization its
        ''' setter is the only path that rebuilds the Encoding object, because Codificacion is
        ''' marked XmlIgnore.
        ''' </summary>
        <System.ComponentModel.Description("Tipo de codificación del texto"), _
         System.ComponentModel.DisplayName("Codificación")> _
         Public Property CodCodificacion() As ECodificaciones
            Get
                Return menuCodificacion
            End Get
            Set(ByVal value As ECodificaciones)
                ' The enum is stored first, because DameEncoding reads menuCodificacion to pick
                ' the matching Encoding.
                menuCodificacion = value
                mobjEncoding = DameEncoding()
            End Set
        End Property

        <System.ComponentModel.Description("Tamaño del buffer de entrada"), _
        System.ComponentModel.DisplayName("Buffer de entrada")> _
        Public Property BufferEntrada() As Integer
            Get
                Return mintBufferEntrada
            End Get
            Set(ByVal value As Integer)
                mintBufferEntrada = value
            End Set
        End Property


        ''' <summary>
        ''' Flag para realizar las conexiones o no mirando el CTS antes de empezar el envio de los datos
        ''' </summary>
        <System.ComponentModel.DisplayName("Control de CTS"), _
       System.ComponentModel.Description("Control de conexiones mediante flag CTS(Clear to Send)")> _
       Public Property ConControlDeCTS() As Boolean
            Get
                Return mbolControlDeCTS
            End Get
            Set(ByVal value As Boolean)
                mbolControlDeCTS = value
            End Set
        End Property

        ''' <summary>
        '''  Flag para realizar las conexiones o no mirando el CD antes de empezar el envio de los datos
        ''' </summary>
        <System.ComponentModel.Description("Control de conexiones mediante flag CD(Portadora)"), _
        System.ComponentModel.DisplayName("Control de CD")> _
        Public Property ConControlDeCD() As Boolean
            Get
                Return mbolControlDeCD
            End Get
            Set(ByVal value As Boolean)
                mbolControlDeCD = value
            End Set
        End Property

        ''' <summary>
        ''' Flag para realizar las conexiones o no mirando el DSR antes de empezar el envio de los datos
        ''' </summary>
        <System.ComponentModel.DisplayName("Control de DSR"), _
        System.ComponentModel.Description("Control de conexiones mediante flag DSR(Data Set Ready)")> _
        Public Property ConControlDeDSR() As Boolean
            Get
                Return mbolControlDeDSR
            End Get
            Set(ByVal value As Boolean)
                mbolControlDeDSR = value
            End Set
        End Property

#End Region

#Region "Métodos "

        ''' <summary>
        ''' This fixed text is what the property grid shows on the collapsed row of an expandable
        ''' ConfigPuertoSerie.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "Configuración de puerto serie"
        End Function

        ''' <summary>
        ''' A single instance is created for the type and shared by ToXmlString and
        ''' ToObjetoConfigPuertoSerie.
        ''' </summary>
        Private Shared mobjXmlSerialize As New Xml.SerializaDinamico(Of ConfigPuertoSerie)()

        'serialize 
        Public Shared Function ToXmlString(ByVal pobjConfig As ConfigPuertoSerie) As String
            ' The result includes CodCodificacion but not Codificacion, so the encoding survives
            ' the round trip as its enum name.
            Return mobjXmlSerialize.SerializaXML(pobjConfig)
        End Function

        'deserialize 
        Public Shared Function ToObjetoConfigPuertoSerie(ByVal pstrXML As String) As ConfigPuertoSerie
            ' The returned object gets its Encoding from the CodCodificacion setter as that
            ' element is read. If the element is absent, the field defaults ASCII and
            ' Encoding.ASCII remain.
            Return mobjXmlSerialize.DesSerializaXML(pstrXML)
        End Function

        ''' <summary>
        ''' This maps the stored enum to the matching static Encoding. Default, and any number
        ''' outside the named members, falls to Encoding.Default. For example, CodCodificacion =
        ''' UTF32 returns Encoding.UTF32.
        ''' </summary>
        Public Function DameEncoding() As Encoding
            Select Case menuCodificacion
                Case Puertos.ConfigPuertoSerie.ECodificaciones.ASCII
                    Return Encoding.ASCII
                Case Puertos.ConfigPuertoSerie.ECodificaciones.BigEndianUnicode
                    Return Encoding.BigEndianUnicode
                Case Puertos.ConfigPuertoSerie.ECodificaciones.Unicode
                    Return Encoding.Unicode
                Case Puertos.ConfigPuertoSerie.ECodificaciones.UTF32
                    Return Encoding.UTF32
                Case Puertos.ConfigPuertoSerie.ECodificaciones.UTF7
                    Return Encoding.UTF7
                Case Puertos.ConfigPuertoSerie.ECodificaciones.UTF8
                    Return Encoding.UTF8
                Case Else
                    Return Encoding.Default
            End Select
        End Function

        ''' <summary>
        ''' This is the reverse of DameEncoding, deriving the enum from the stored Encoding object.
        ''' Despite being a query, it writes Encoding.Default into mobjEncoding when that field is
        ''' Nothing.
        ''' </summary>
        Public Function DameCodEncoding() As ECodificaciones
            If mobjEncoding Is Nothing Then
                mobjEncoding = Encoding.Default
                Return ECodificaciones.Default
            End If
            ' Encodings are matched by EncodingName rather than by reference. A separately
            ' constructed encoder whose name equals one of the static encodings maps to that
            ' member, and a name matching none, such as a code page encoding, yields Default.
            ' Because the two name sides come from the same runtime, the comparison holds whatever
            ' the display language.
            Select Case mobjEncoding.EncodingName
                Case Encoding.ASCII.EncodingName
                    Return ECodificaciones.ASCII
                Case Encoding.BigEndianUnicode.EncodingName
                    Return ECodificaciones.BigEndianUnicode
                Case Encoding.Unicode.EncodingName
                    Return ECodificaciones.Unicode
                Case Encoding.UTF32.EncodingName
                    Return ECodificaciones.UTF32
                Case Encoding.UTF7.EncodingName
                    Return ECodificaciones.UTF7
                Case Encoding.UTF8.EncodingName
                    Return ECodificaciones.UTF8
                ' After this fallback, the enum says Default while mobjEncoding keeps the
                ' unmatched Encoding object. A later read of CodCodificacion followed by its
                ' setter would replace that object with Encoding.Default.
                Case Else
                    Return ECodificaciones.Default
            End Select
        End Function


#End Region

    End Class

#End Region

End Namespace
