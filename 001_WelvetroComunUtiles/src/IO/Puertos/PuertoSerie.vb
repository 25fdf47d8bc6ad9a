Imports System.IO.Ports
Imports System.Text
Imports System.Threading
Imports System.Threading.Thread
Imports System.Timers

Namespace IO.Puertos
''' <summary> Clase que gestiona un puerto serie </summary> 
''' <remarks></remarks>
Public Class PuertoSerie
    Implements IDisposable

#Region " Constantes "

    'Tiempo de espera en la lectura
    Private Const TIMEOUT_LECTURA As Integer = 2000

#End Region

#Region " Variables "

    '---------------------------------------------------------------------------------------------
    'Variables
    '---------------------------------------------------------------------------------------------
    'Puerto serie
    Private WithEvents moPuerto As SerialPort

    Private disposedValue As Boolean            'Para detectar llamadas redundantes    

    Private mstrNombre As String                'Nombre del puerto 
    Private mintBaudios As Integer              'Baudios
    Private menuParidad As Parity               'Paridad
    Private menuBitsDatos As EBitsDatos         'Bits de datos
    Private menuBitParada As StopBits           'Bits de parada
    Private menuControlFlujo As Handshake       'Control de Flujo

    'Otras propiedades
    Private mbolControlDeCTS As Boolean
    Private mbolControlDeCD As Boolean
    Private mbolControlDeDSR As Boolean
    Private mobjEncoding As Encoding
    ''' <summary>
    ''' Size in bytes handed to SerialPort.ReadBufferSize when Abrir builds the port. Polling reads
    ''' only while the pending count is at most this value.
    ''' </summary>
    Private mintBufferEntrada As Integer = 1024000        'Tamaño del buffer de lectura

    'Variables internas
    Private mbolSinConexion As Boolean = True   'Si no hay conexión
    ''' <summary>
    ''' Starts True so a new instance counts as closed: Abrir proceeds and Cerrar returns at once.
    ''' </summary>
    Private mbolParado As Boolean = True        'Si se cerró el puerto
    ''' <summary>
    ''' True while Abrir runs. The poll and ErrorReceived return early, and PinChanged skips the
    ''' connection lock that Abrir already holds.
    ''' </summary>
    Private mbolAbriendo As Boolean = False
    Private mintTimeOutLectura As Integer = TIMEOUT_LECTURA     'Time Out para la lectura
    Private mintTimeOutEscritura As Integer = TIMEOUT_LECTURA   'Time Out para la escritura
    ''' <summary>
    ''' Poll interval in milliseconds, copied to the timer on every successful Abrir.
    ''' </summary>
    Private mintTiempoLectura As Integer = 1000  'Un segundo

    'Aquí tendremos los bloqueos
    Private mobjBloqConexion As New ReaderWriterLock

    Private mobjBloq As New ReaderWriterLock

#End Region

#Region " Timer "

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, so polling and every listener it
    ''' calls run off the caller's thread, alongside the SerialPort event threads.
    ''' </summary>
    Private WithEvents mobjTimer As System.Timers.Timer = New System.Timers.Timer

#End Region

#Region " Eventos "

    'Delegado llamado cuando hay cambio en cualquier pin (general)
    Public OnCambioEstadoConexion As CambioEstadoConexion
    'Delegado llamado para avisarnos de que se han recibido datos de entrada
    Public OnDatosRecibidos As DatosRecibidos
    'Delegado llamado para avisarnos de un error al recibir datos de entrada
    Public OnDatosRecibidosError As DatosRecibidosError

    ''' <summary>
    ''' Listeners are public delegate fields, not events, so assigning one replaces any listener
    ''' already stored. They are invoked from timer and SerialPort threads.
    ''' </summary>
    Public Delegate Sub CambioEstadoConexion(ByVal sender As Object, ByVal e As PuertoSerieEventArgument)
    Public Delegate Sub DatosRecibidos(ByVal sender As Object, ByVal e As PuertoSerieEventArgument)
    Public Delegate Sub DatosRecibidosError(ByVal sender As Object, ByVal e As PuertoSerieEventArgument)

#End Region

#Region " Propiedades "


    Public Property ConControlDeCTS() As Boolean
        Get
            Return mbolControlDeCTS
        End Get
        Set(ByVal value As Boolean)
            mbolControlDeCTS = value
        End Set
    End Property


    Public Property ConControlDeCD() As Boolean
        Get
            Return mbolControlDeCD
        End Get
        Set(ByVal value As Boolean)
            mbolControlDeCD = value
        End Set
    End Property


    Public Property ConControlDeDSR() As Boolean
        Get
            Return mbolControlDeDSR
        End Get
        Set(ByVal value As Boolean)
            mbolControlDeDSR = value
        End Set
    End Property


    ''' <summary>
    ''' Name, speed, parity, bits and flow control are read only when Abrir creates the SerialPort.
    ''' A change while the port object exists has no effect until it has been disposed.
    ''' </summary>
    Public Property NombrePuerto() As String
        Get
            Return mstrNombre
        End Get
        Set(ByVal Value As String)
            mstrNombre = Value
        End Set
    End Property

    Public Property Baudios() As Integer
        Get
            Return mintBaudios
        End Get
        Set(ByVal Value As Integer)
            mintBaudios = Value
        End Set
    End Property

    Public Property Paridad() As EParidad
        Get
            Return CType(menuParidad, EParidad)
        End Get
        Set(ByVal Value As EParidad)
            menuParidad = CType(Value, Parity)
        End Set
    End Property

    Public Property BitsDatos() As EBitsDatos
        Get
            Return menuBitsDatos
        End Get
        Set(ByVal Value As EBitsDatos)
            menuBitsDatos = Value
        End Set
    End Property

    Public Property BitsParada() As StopBits
        Get
            Return menuBitParada
        End Get
        Set(ByVal Value As StopBits)
            menuBitParada = Value
        End Set
    End Property

    Public Property ControlFlujo() As EControlFlujo
        Get
            Return CType(menuControlFlujo, EControlFlujo)
        End Get
        Set(ByVal Value As EControlFlujo)
            menuControlFlujo = CType(Value, Handshake)
        End Set
    End Property

    Public ReadOnly Property EstaAbierto() As Boolean
        Get
            ' With no port object, before the first open or after disposal, the Boolean default
            ' False is returned.
            If moPuerto IsNot Nothing Then
                Return moPuerto.IsOpen
            End If
        End Get
    End Property

    Public Property Codificacion() As System.Text.Encoding
        Get
            Return mobjEncoding
        End Get
        Set(ByVal value As System.Text.Encoding)
            mobjEncoding = value
        End Set
    End Property


    Public Property BufferEntrada() As Integer
        Get
            Return mintBufferEntrada
        End Get
        Set(ByVal value As Integer)
            mintBufferEntrada = value
        End Set
    End Property


    Public Property TiempoLectura() As Integer
        Get
            Return mintTiempoLectura
        End Get
        Set(ByVal value As Integer)
            mintTiempoLectura = value
        End Set
    End Property


    Public Property TimeOutEscritura() As Integer
        Get
            Return mintTimeOutEscritura
        End Get
        Set(ByVal value As Integer)
            mintTimeOutEscritura = value
        End Set
    End Property


    Public Property TimeOutLectura() As Integer
        Get
            Return mintTimeOutLectura
        End Get
        Set(ByVal value As Integer)
            mintTimeOutLectura = value
        End Set
    End Property


    ''' <summary>
    ''' The public setter changes what Enviar accepts: while True, every send throws
    ''' PuertoSeriePuertoDesconectadoException and each poll re-reads the control lines.
    ''' </summary>
    Public Property SinConexion() As Boolean
        Get
            Return mbolSinConexion
        End Get
        Set(ByVal Value As Boolean)
            mbolSinConexion = Value
        End Set
    End Property

#End Region

#Region " Subrutinas privadas "


    ''' <summary>
    ''' The timer is switched off first so a slow pass cannot overlap the next tick. Leaving at the
    ''' first guard, before the Try, keeps it off until Abrir enables it. Exits inside the Try still
    ''' pass through Finally and switch it back on.
    ''' </summary>
    Private Sub mobjTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mobjTimer.Elapsed
        Dim stLeido As String

        'Detenemos el timer
        mobjTimer.Enabled = False

        If mbolParado Or mbolAbriendo Then Exit Sub

        Try
            stLeido = String.Empty
            ' While connected, line changes arrive through PinChanged. The poll rechecks the lines
            ' only to notice when a dropped link comes back.
            If SinConexion Then
                'Comprobamos si el puerto se ha caído
                SinConexion = ComprobarCaidaPuerto(SinConexion)
            End If
            ' Rechecked after each step because Cerrar or Abrir on another thread can change the
            ' flags meanwhile.
            If mbolParado Or mbolAbriendo Then Exit Sub
            stLeido = ObtenerDatosLeidos()

            If mbolParado Or mbolAbriendo Then Exit Sub

            If Not OnDatosRecibidos Is Nothing Then
                'Sólo si es distinto de cadena vacía
                If Not String.IsNullOrEmpty(stLeido) Then
                    ' Empty reads are not reported. A listener that throws here lands in the Catch
                    ' below, which reports an error and reopens the port.
                    OnDatosRecibidos.Invoke(Me, New PuertoSerieEventArgument(stLeido))
                End If
            End If

        Catch ex As Exception

            'Generamos el error
            If Not OnDatosRecibidosError Is Nothing Then
                ' Read failures are handled inside ObtenerDatosLeidos, so this path sees other
                ' failures. All of them are reported as RXOver whatever the cause.
                OnDatosRecibidosError.Invoke(Me, New PuertoSerieEventArgument(SerialError.RXOver))
            End If

            'Cerramos y Abrimos el puerto y salimos           
            ReAbrir()

        Finally
            'Activamos el timer           
            mobjTimer.Enabled = True
        End Try
    End Sub


    ''' <summary> Evento que se lanza cuando se produce un error de conexión </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub moPuerto_ErrorReceived(ByVal sender As Object, ByVal e As SerialErrorReceivedEventArgs) Handles moPuerto.ErrorReceived
        ' Ignored while closed or opening. The actual SerialError type is passed on here, unlike
        ' the poll, which always reports RXOver.
        If mbolParado Or mbolAbriendo Then Exit Sub

        Try

            If Not OnDatosRecibidosError Is Nothing Then
                OnDatosRecibidosError.Invoke(Me, New PuertoSerieEventArgument(e.EventType))
            End If
            'Comprobamos si el puerto se ha caído
            SinConexion = ComprobarCaidaPuerto(SinConexion)


        Catch ex As Exception
            ReAbrir()
        End Try
    End Sub

    ''' <summary> Lanza el evento cuando se modifica algún PIN de la conexión </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub moPuerto_PinChanged(ByVal sender As Object, ByVal e As SerialPinChangedEventArgs) Handles moPuerto.PinChanged
        ' Only a closed port stops pin handling. During Abrir the handler runs without the lock,
        ' which Abrir holds on another thread; otherwise this would wait TIMEOUT_LECTURA and then
        ' fail into the Catch.
        If mbolParado Then Exit Sub

        Try
            'Si estamos reabriendo, no
            If Not mbolAbriendo Then mobjBloqConexion.AcquireWriterLock(TIMEOUT_LECTURA)

            Select Case e.EventType
                Case SerialPinChange.Break
                    'Lanzamos el evento de conexión (desconexión)
                    If Not OnCambioEstadoConexion Is Nothing Then
                        ' Break only reports the current state and leaves SinConexion as it is.
                        OnCambioEstadoConexion.Invoke(Me, New PuertoSerieEventArgument(moPuerto IsNot Nothing AndAlso moPuerto.IsOpen, SinConexion))
                    End If

                Case SerialPinChange.CDChanged
                    ' And evaluates both operands, but the null test is one of them, and AndAlso
                    ' keeps IsOpen from being read on Nothing. A low line means no link.
                    If mbolControlDeCD And moPuerto Is Nothing = False AndAlso moPuerto.IsOpen Then
                        'Positivo si el pin no lo tiene asignado
                        SinConexion = Not (moPuerto.CDHolding)
                        'Lanzamos el evento de conexión (desconexión)
                        If Not OnCambioEstadoConexion Is Nothing Then
                            OnCambioEstadoConexion.Invoke(Me, New PuertoSerieEventArgument(moPuerto.IsOpen, SinConexion))
                        End If
                    End If

                Case SerialPinChange.CtsChanged
                    If mbolControlDeCTS And moPuerto Is Nothing = False AndAlso moPuerto.IsOpen Then
                        'Positivo si el pin no lo tiene asignado
                        SinConexion = Not (moPuerto.CtsHolding)
                        'Lanzamos el evento de conexión (desconexión)
                        If Not OnCambioEstadoConexion Is Nothing Then
                            OnCambioEstadoConexion.Invoke(Me, New PuertoSerieEventArgument(moPuerto.IsOpen, SinConexion))
                        End If
                    End If

                Case SerialPinChange.DsrChanged
                    If mbolControlDeDSR And moPuerto Is Nothing = False AndAlso moPuerto.IsOpen Then
                        'Positivo si el pin no lo tiene asignado
                        SinConexion = Not (moPuerto.DsrHolding)
                        'Lanzamos el evento de conexión (desconexión)
                        If Not OnCambioEstadoConexion Is Nothing Then
                            OnCambioEstadoConexion.Invoke(Me, New PuertoSerieEventArgument(moPuerto.IsOpen, SinConexion))
                        End If
                    End If

                Case SerialPinChange.Ring
                    'No implementado
                Case Else
                    'No hay

            End Select

        Catch ex As Exception

            'Generamos el error
            If Not OnDatosRecibidosError Is Nothing Then
                OnDatosRecibidosError.Invoke(Me, New PuertoSerieEventArgument(SerialError.RXOver))
            End If

            'Cerramos y abrimos de nuevo
            ReAbrir()

        Finally
            ' Released only if this thread holds it: the wait may have timed out, or Abrir on
            ' another thread may hold it.
            If mobjBloqConexion.IsWriterLockHeld Then mobjBloqConexion.ReleaseWriterLock()

            'Lanzamos el evento de conexión (desconexión)
            If Not OnCambioEstadoConexion Is Nothing Then
                ' Raised on every pin change, Ring included, so a CD, CTS or DSR change already
                ' reported above reaches listeners twice. Cerrar on another thread may have left no
                ' port, which counts as closed.
                OnCambioEstadoConexion.Invoke(Me, New PuertoSerieEventArgument(moPuerto IsNot Nothing AndAlso moPuerto.IsOpen, SinConexion))
            End If
        End Try
    End Sub

#End Region

#Region " Métodos constructores "

    ''' <summary> Constructor que crea una instancia de PuertoSerie con el puerto indicado. Si no se especifican
    ''' parámetros de configuración se asignan los valores por defecto para una conexión RS232. </summary>
    ''' <param name="pobConfigPuertoSerie">Objeto que contine el objeto de configuración del puerto serie</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal pobConfigPuertoSerie As ConfigPuertoSerie)
        With pobConfigPuertoSerie
            mstrNombre = .NombrePuerto
            mintBaudios = .Baudios
            ' Paridad and ControlFlujo go through their properties to convert the public enums to
            ' Parity and Handshake. The other values are copied as they are.
            Paridad = .Paridad
            menuBitsDatos = .BitsDatos
            menuBitParada = .BitsParada
            ControlFlujo = .ControlFlujo
            mbolControlDeCTS = .ConControlDeCTS
            mbolControlDeCD = .ConControlDeCD
            mbolControlDeDSR = .ConControlDeDSR
            mobjEncoding = .Codificacion
            mintBufferEntrada = .BufferEntrada
            mintTimeOutLectura = .TimeOutLectura
            mintTimeOutEscritura = .TimeOutEscritura
            mintTiempoLectura = .TiempoLectura
        End With

    End Sub

    ''' <summary>Constructor que crea una instancia de PuertoSerie con el puerto indicado. Si no se especifican 
    ''' parámetros de configuración se asignan los valores por defecto para una conexión RS232.  </summary>
    ''' <remarks></remarks>
    Public Sub New()
        'Si hay puertos dados de alta
        If SerialPort.GetPortNames.Length > 0 Then

            ' The first name the system lists is used. With no ports every field keeps its
            ' default, so the name is Nothing and Abrir fails the name check.
            mstrNombre = SerialPort.GetPortNames()(0)
            mintBaudios = 9600
            menuParidad = Parity.None
            menuBitsDatos = EBitsDatos.OCHO
            menuBitParada = StopBits.One
            menuControlFlujo = Handshake.None
            mobjEncoding = System.Text.Encoding.ASCII
        End If
    End Sub

    ''' <summary> Constructor que crea una instancia de PuertoSerie con los parámetros de configuración 
    ''' proporcionado. </summary>
    ''' <param name="pstNombre">Nombre del puerto</param>
    ''' <param name="pintBaudios">Baudios del puerto</param>
    ''' <param name="penuParidad">Tipo de paridad del puerto</param>
    ''' <param name="penuBitsDatos">Bits de datos</param>
    ''' <param name="penuBitParada">Bit de parada</param>
    ''' <param name="penuControlFlujo">Control de flujo</param>
    ''' <param name="pobjEncoding">Tipo de codificación</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal pstNombre As String, _
                ByVal pintBaudios As Integer, _
                ByVal penuParidad As EParidad, _
                ByVal penuBitsDatos As EBitsDatos, _
                ByVal penuBitParada As StopBits, _
                ByVal penuControlFlujo As EControlFlujo, _
                ByVal pobjEncoding As System.Text.Encoding)

        ' Buffer size, timeouts, poll interval and the CTS, CD and DSR checks keep their field
        ' defaults: 1024000 bytes, 2000 ms, 1000 ms and all checks off.
        mstrNombre = pstNombre
        mintBaudios = pintBaudios
        menuParidad = CType(penuParidad, Parity)
        menuBitsDatos = penuBitsDatos
        menuBitParada = penuBitParada
        menuControlFlujo = CType(penuControlFlujo, Handshake)
        mobjEncoding = pobjEncoding
    End Sub

#End Region

#Region "IDisposable Support"

    ''' <summary>Método Dispose</summary>
    ''' <param name="disposing">Dispose</param>
    ''' <remarks></remarks>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not (disposedValue) Then
            If moPuerto IsNot Nothing Then
                Try
                    'Cerramos el puerto
                    If moPuerto.IsOpen Then moPuerto.Close()
                    'Liberamos los recursos                    
                    moPuerto.Dispose()
                    'Liberamos el puerto
                    moPuerto = Nothing
                Catch ex As Exception
                    'No hacemos nada
                End Try
            End If
        End If
        ' Cerrar disposes through here too. Abrir clears this flag and creates a new SerialPort,
        ' so an instance can be opened again after disposal.
        disposedValue = True
    End Sub


    ''' <summary>Método Dispose</summary>    
    Overloads Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en el Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region " Métodos públicos "

    '''<summary> Abre el puerto </summary> 
    ''' <remarks></remarks>
    Public Sub Abrir()
        Dim bolHayErrores As Boolean = False
        ' A call while running or already opening returns silently instead of throwing.
        If Not mbolParado Or mbolAbriendo Then Exit Sub
        Try
            ' Set before waiting on the lock so the poll and error handlers stand aside for the
            ' whole open.
            mbolAbriendo = True
            'Bloqueamos el proceso de conexión del puerto
            mobjBloqConexion.AcquireWriterLock(Timeout.Infinite)
            ' The port object is kept across opens until Dispose, which Cerrar calls, sets it to
            ' Nothing.
            If moPuerto Is Nothing Then
                'Estamos abriendo, así que no hay señal
                SinConexion = True
                'Comprobamos que el puerto está en el listado de los puertos disponibles
                If ComprobarPuerto(mstrNombre) = False Then
                    ' Raised inside the Try, so the generic handler below wraps it. Callers
                    ' receive a PuertoSerieException with this one as inner exception.
                    Throw New PuertoSerieNombreIncorrectoException
                End If
                ' EBitsDatos values are the bit counts themselves. Ninguno gives 0, which
                ' SerialPort rejects with ArgumentOutOfRangeException.
                moPuerto = New SerialPort(mstrNombre, mintBaudios, menuParidad, _
                                        CType(menuBitsDatos, Integer), _
                                        menuBitParada)

                'No hay error
                disposedValue = False

                With moPuerto
                    'Propiedades adicionales
                    .ReadTimeout = mintTimeOutLectura
                    .WriteTimeout = mintTimeOutEscritura
                    .Handshake = menuControlFlujo
                    .ReadBufferSize = mintBufferEntrada

                    If mobjEncoding IsNot Nothing Then
                        .Encoding = mobjEncoding
                    Else
                        .Encoding = System.Text.Encoding.ASCII
                    End If


                End With
            End If

            With moPuerto
                If Not moPuerto Is Nothing AndAlso Not .IsOpen Then
                    'Puede que el programador lo ponga a Nothing, 
                    'así que estamos abriendo.
                    disposedValue = False

                    .Open()

                    ' Only without handshake, because with RequestToSend flow control the driver
                    ' drives RTS and setting RtsEnable raises InvalidOperationException.
                    If .Handshake = Handshake.None Then
                        .RtsEnable = True
                        .DtrEnable = False
                    End If

                    'Miramos si la conexión de los PIN está o no conectada
                    bolHayErrores = False
                    ' Each enabled check overwrites the previous one, so the later line wins in
                    ' the order CD, CTS, DSR.
                    If mbolControlDeCD And moPuerto Is Nothing = False AndAlso moPuerto.IsOpen Then
                        'Positivo si el pin no lo tiene asignado
                        bolHayErrores = Not (moPuerto.CDHolding)
                    End If
                    If mbolControlDeCTS And moPuerto Is Nothing = False AndAlso moPuerto.IsOpen Then
                        'Positivo si el pin no lo tiene asignado
                        bolHayErrores = Not (moPuerto.CtsHolding)
                    End If

                    If mbolControlDeDSR And moPuerto Is Nothing = False AndAlso moPuerto.IsOpen Then
                        'Positivo si el pin no lo tiene asignado
                        bolHayErrores = Not (moPuerto.DsrHolding)
                    End If

                    'Comprobamos que no hay más errores de los pines
                    bolHayErrores = ComprobarCaidaPuerto(bolHayErrores)

                    'Asignamos el tiempo de lectura
                    mobjTimer.Interval = mintTiempoLectura

                    'Establecemos el que estamos y no estamos conectados
                    SinConexion = bolHayErrores

                    'Estamos pasando al estado activo
                    mbolParado = False

                    'Lanzamos el evento de conexión
                    If Not OnCambioEstadoConexion Is Nothing Then
                        OnCambioEstadoConexion.Invoke(Me, New PuertoSerieEventArgument(moPuerto.IsOpen, bolHayErrores))
                    End If

                    mobjTimer.Enabled = True
                End If
            End With


        Catch ex As System.InvalidOperationException
            ' InvalidOperationException from Open means this SerialPort is already open.
            EstableceValoresSinAbrir()
            Throw New PuertoSeriePuertoAbiertoException(ex)
        Catch ex As ArgumentOutOfRangeException
            EstableceValoresSinAbrir()
            Throw New PuertoSeriePropiedadesIncorrectasException(ex)
        Catch ex As ArgumentException
            EstableceValoresSinAbrir()


            ' A name not starting with COM, in any case, is reported as a wrong name. An empty or
            ' COM-prefixed name that is still refused is reported as a wrong file type.
            If Not String.IsNullOrEmpty(mstrNombre) AndAlso Not mstrNombre.ToUpper.StartsWith("COM") Then
                Throw New PuertoSerieNombreIncorrectoException(ex)
            End If
            'Error al leer, es que no empieza por COM1 ... Ni es un archivo ...
            Throw New PuertoSerieTipoArchivoIncorrectoException(ex)

        Catch ex As System.IO.IOException
            EstableceValoresSinAbrir()
            Throw New PuertoSerieEstadoIncorrectoException(ex)
        Catch ex As UnauthorizedAccessException
            ' Open raises this when another process already holds the port.
            EstableceValoresSinAbrir()
            Throw New PuertoSerieAccesoDenegadoException(ex)
        Catch ex As Exception
            EstableceValoresSinAbrir()
            Throw New PuertoSerieException(ex)
        Finally
            'Desbloqueamos el proceso
            mobjBloqConexion.ReleaseWriterLock()

            ' Cleared only after the lock is free, so pin events during the open keep skipping it.
            mbolAbriendo = False
        End Try
    End Sub

    ''' <summary> Cierra el puerto </summary> 
    ''' <remarks></remarks>
    Public Sub Cerrar()
        'Fuera bloqueos
        If mbolAbriendo Or mbolParado Then Exit Sub

        Try

            'Detenemos el timer
            mobjTimer.Enabled = False
            'Marcamos como parado
            mbolParado = True
            'Sin conexión
            SinConexion = True


            'Bloqueamos el proceso de conexión del puerto
            mobjBloqConexion.AcquireWriterLock(Timeout.Infinite)

            Dim oPuerto As SerialPort = moPuerto
            If Not moPuerto Is Nothing Then
                With oPuerto
                    If .IsOpen Then
                        ' Pending input and unsent output are discarded, not delivered, before the
                        ' stream closes.
                        If .BytesToRead > 0 Then .DiscardInBuffer()
                        If .BytesToWrite > 0 Then .DiscardOutBuffer()
                        .BaseStream.Flush()
                        ' Dispose then closes the SerialPort and sets moPuerto to Nothing. A port
                        ' that was not open keeps its object.
                        .BaseStream.Close()
                        'Liberamos el puerto
                        Me.Dispose()
                    End If
                End With

            End If

            'Lanzamos el evento de conexión (desconexión)
            If Not OnCambioEstadoConexion Is Nothing Then
                ' Always reports closed and disconnected, whether or not a port object existed.
                OnCambioEstadoConexion.Invoke(Me, New PuertoSerieEventArgument(False, True))
            End If

        Catch ex As Exception
            'Marcamos como no parado
            mbolParado = False
            ' On failure the instance is marked as running again, so Cerrar can be retried.
            SinConexion = True
        Finally
            mobjBloqConexion.ReleaseWriterLock()

        End Try

    End Sub


    ''' <summary> Envia datos al puerto serie </summary> 
    ''' <param name="stDatos">Datos a enviar al puerto serie</param>  
    ''' <returns>Verdadero o Falso</returns>
    ''' <remarks></remarks>
    Public Function Enviar(ByVal stDatos As String) As Boolean
        Return Enviar(stDatos, String.Empty)
    End Function


    ''' <summary> Envia datos al puerto serie </summary> 
    ''' <param name="stDatos">Datos a enviar al puerto serie</param> 
    ''' <param name="stFinalLinea">Caracter/es que determinan el fin de línea</param> 
    ''' <returns>Verdadero o Falso</returns>
    ''' <remarks></remarks>
    Public Function Enviar(ByVal stDatos As String, ByVal stFinalLinea As String) As Boolean

        ' Checked before the lock, so a stopped port fails without waiting.
        If mbolParado Then Throw New PuertoSeriePuertoNoAbiertoException

        ' The reader lock lets sends run together while Abrir, Cerrar and PinChanged exclude them.
        ' A wait beyond 10000 ms raises an exception that reaches the generic handler.
        Try

            'Bloqueamos el proceso de conexión del puerto (como lector intentamos hasta los 10 segundos)
            mobjBloqConexion.AcquireReaderLock(10000)

            With moPuerto
                ' The ending is appended to the text, so Enviar("AT", vbCr) writes the three
                ' characters A, T, CR. A Nothing or empty text sends only the ending.
                If Not moPuerto Is Nothing AndAlso .IsOpen AndAlso Not SinConexion Then
                    'Si no hay datos
                    If String.IsNullOrEmpty(stDatos) Then stDatos = String.Empty

                    'Si se especifica un final de línea por aquí
                    If Not String.IsNullOrEmpty(stFinalLinea) Then .NewLine = stFinalLinea

                    'Enviamos los datos seguidos del final de línea
                    .Write(stDatos + stFinalLinea)

                Else
                    ' Also raised while SinConexion is True, which follows the CD, CTS and DSR
                    ' checks.
                    Throw New PuertoSeriePuertoDesconectadoException
                End If
            End With

        Catch ex As InvalidOperationException
            ' Write raises InvalidOperationException when the port is closed.
            Throw New PuertoSeriePuertoNoAbiertoException(ex)
        Catch ex As TimeoutException
            Throw New PuertoSerieTiempoSuperadoException(ex)
        Catch ex As PuertoSeriePuertoDesconectadoException
            'Para que no interfiera en los generalistas
            Throw ex
        Catch ex As Exception
            Throw New PuertoSerieException(ex)
        Finally
            'En cualquier caso, nos vamos del método
            'Desbloqueamos el proceso
            If mobjBloqConexion.IsReaderLockHeld Then mobjBloqConexion.ReleaseReaderLock()
        End Try

        ' Only True is ever returned; every failure is an exception.
        Return True

    End Function

#End Region

#Region " Métodos privados "

    ''' <summary>
    ''' Called from timer and SerialPort event threads, so failures are swallowed. A failed Abrir
    ''' leaves the instance marked as running but disconnected, which the Cerrar call of the next
    ''' attempt resets.
    ''' </summary>
    Private Sub ReAbrir()

        Try
            Cerrar()
            Abrir()
        Catch ex As Exception
            'Nada, era ver si conecta
        End Try

    End Sub

    ''' <summary> Comprueba que el puerto indicado exista en los puertos
    ''' reconocidos por el sistema </summary> 
    ''' <param name="pstrNombrePuerto">Nombre del puerto </param>
    ''' <returns>Verdadero o Falso</returns>
    ''' <remarks></remarks>
    Public Function ComprobarPuerto(ByVal pstrNombrePuerto As String) As Boolean
        ' Nothing and empty names are refused before the system list is read.
        If String.IsNullOrEmpty(pstrNombrePuerto) Then
            Return False
        End If
        For i As Integer = 0 To SerialPort.GetPortNames.Length - 1
            ' Comparison ignores case, so "com3" matches "COM3".
            If SerialPort.GetPortNames()(i).ToUpper = pstrNombrePuerto.ToUpper Then Return True
        Next
        Return False
    End Function


    ''' <summary> Deja la clase en estado desconectado y resetea las variables internas </summary> 
    ''' <remarks></remarks>
    Private Sub EstableceValoresSinAbrir()
        'Estamos parados
        mbolParado = True
        ' Marked as stopped, so another Abrir tries again, and the poll, which ReAbrir may have
        ' reached, stops until an Abrir succeeds.
        mobjTimer.Enabled = False
        'No hay conexión por defecto
        SinConexion = True
    End Sub

    ''' <summary> Comprueba la caída de alguno de los puertos </summary> 
    ''' <param name="pbolSinConexion">indica si estamos actualmente si hay conexión</param>  
    ''' <returns>Verdadero o Falso</returns>
    ''' <remarks></remarks>
    Private Function ComprobarCaidaPuerto(ByVal pbolSinConexion As Boolean) As Boolean
        'Miramos si la conexión de los PIN está o no conectada
        If mbolControlDeCD And moPuerto Is Nothing = False AndAlso moPuerto.IsOpen Then
            'Positivo si el pin no lo tiene asignado
            pbolSinConexion = Not (moPuerto.CDHolding)
        End If
        ' As in Abrir, the last enabled check decides: with CD and DSR watched, CD low and DSR
        ' high gives False. With no check enabled the input comes back unchanged.
        If mbolControlDeCTS And moPuerto Is Nothing = False AndAlso moPuerto.IsOpen Then
            'Positivo si el pin no lo tiene asignado
            pbolSinConexion = Not (moPuerto.CtsHolding)
        End If

        If mbolControlDeDSR And moPuerto Is Nothing = False AndAlso moPuerto.IsOpen Then
            'Positivo si el pin no lo tiene asignado
            pbolSinConexion = Not (moPuerto.DsrHolding)
        End If
        Return pbolSinConexion
    End Function

    ''' <summary> Obtiene los datos leídos por el puerto serie </summary> 
    ''' <remarks></remarks>
    Private Function ObtenerDatosLeidos() As String
        'Analizamos lo que nos llega

        Dim stLeido As String = String.Empty

        Try
            With moPuerto
                'Comprobamos que el puerto está abierto
                If .IsOpen Then
                    ' Reads only when something is pending and the count is at most
                    ' ReadBufferSize. ReadExisting takes everything available, decoded with the
                    ' port's Encoding.
                    If .BytesToRead > 0 Then
                        If .BytesToRead <= .ReadBufferSize Then
                            'Leemos el contenido del puerto y lo dejamos listo para
                            'la próximo llamada
                            stLeido = .ReadExisting()
                        End If
                    End If
                End If
            End With
            ' Callers get an empty string, never Nothing.
            If stLeido Is Nothing Then
                stLeido = String.Empty
            End If
        Catch ex As System.IO.IOException
            'Error de lectura, se purga el puerto
            If mbolParado Then
                'Cerrando así que salimos
                Return String.Empty
            End If

            'Esto falla cuando se extrae el cable
            'Comprobamos si el puerto se ha caído
            If SinConexion Then
                'La anterior vez ya capturamos el error
                Return String.Empty
            End If

            ' While closing, or while the link is already marked down, an error returns empty with
            ' no report. Otherwise the input is purged and RXOver reported.
            PurgarBufferLectura()

            'Generamos el error
            If Not OnDatosRecibidosError Is Nothing Then
                OnDatosRecibidosError.Invoke(Me, New PuertoSerieEventArgument(SerialError.RXOver))
            End If
        Catch ex As TimeoutException
            'Error de lectura, se purga el puerto
            If mbolParado Then
                'Cerrando así que salimos
                Return String.Empty
            End If

            'Esto falla cuando se extrae el cable
            'Comprobamos si el puerto se ha caído
            If SinConexion Then
                'La anterior vez ya capturamos el error
                Return String.Empty
            End If

            ' A read timeout gets the same treatment as an IOException.
            PurgarBufferLectura()

            'Generamos el error
            If Not OnDatosRecibidosError Is Nothing Then
                OnDatosRecibidosError.Invoke(Me, New PuertoSerieEventArgument(SerialError.RXOver))
            End If
        Catch ex As Exception
            'Error de lectura, se purga el puerto
            PurgarBufferLectura()
            'Generamos el error
            If Not OnDatosRecibidosError Is Nothing Then
                ' Any other failure purges and reports whatever the closed or disconnected state.
                OnDatosRecibidosError.Invoke(Me, New PuertoSerieEventArgument(SerialError.RXOver))
            End If
        End Try

        Return stLeido
    End Function

    ''' <summary> Purga el buffer de lectura del puerto </summary> 
    ''' <remarks></remarks>
    Private Sub PurgarBufferLectura()
        Try
            ' Failures while purging are swallowed.
            If moPuerto Is Nothing = False AndAlso moPuerto.IsOpen AndAlso moPuerto.BytesToRead > 0 Then
                moPuerto.DiscardInBuffer()
            End If
        Catch ex As Exception
            'No hacemos nada
        End Try
    End Sub
#End Region

#Region " Métodos públicos "

    ''' <summary> Muestra el estado del puerto serie </summary>  
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' Fixed text; no port state is included.
        Return "Configuración puerto serie"
    End Function


#End Region

#Region " Enumeraciones "

    ''' <summary>
    ''' Values equal their Parity members, so the CType casts in Paridad and the constructors map
    ''' one to one.
    ''' </summary>
    Public Enum EParidad
        Ninguno = Parity.None
        Impar = Parity.Odd
        Par = Parity.Even
        Marca = Parity.Mark
        Espacio = Parity.Space
    End Enum

    ''' <summary>
    ''' Each value is the data bit count given to SerialPort. Ninguno (0) is outside the accepted
    ''' range of 5 to 8.
    ''' </summary>
    Public Enum EBitsDatos
        Ninguno = 0
        CINCO = 5
        SEIS = 6
        SIETE = 7
        OCHO = 8
    End Enum

    ''' <summary>
    ''' Values equal their Handshake members. Hardware is RequestToSend.
    ''' </summary>
    Public Enum EControlFlujo
        Ninguno = Handshake.None
        XOnXOff = Handshake.XOnXOff
        Hardware = Handshake.RequestToSend
        Hardware_XOnXOff = Handshake.RequestToSendXOnXOff
    End Enum

#End Region

End Class
End Namespace
