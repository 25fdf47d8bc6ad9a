Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml

''' *****************************************************************************
''' <summary>Utilidades de proposito general para manipular objetos, textos, imágenes, etc...</summary>
''' *****************************************************************************
Public Class Funciones


#Region "VARIABLES PRIVADAS"
    ''' <summary>
    ''' This is a fixed Spanish culture, independent of the thread culture. FormatoFechaLocal
    ''' returns this same instance to every caller, so a change made through it is seen by all.
    ''' </summary>
    Private Shared moFormatoFechaLocal As Globalization.DateTimeFormatInfo = New Globalization.CultureInfo("es-ES").DateTimeFormat
#End Region

#Region "CONSTRUCTOR"
    ''' <summary>Constructor de la clase</summary>
    Private Sub New()

    End Sub
#End Region

#Region "METODOS PUBLICOS"

    ''' <summary>
    ''' Da formato a la cadena mensaje pasada como parámetro.
    ''' </summary>
    ''' <param name="ex">Excepción a formatear.</param>
    ''' <returns>Una cadena de texto.</returns>
    Public Shared Function FormatearError(ByVal ex As Exception) As String
        Return FormatearError(ex, False)
    End Function

    ''' <summary>
    ''' Da formato a la cadena mensaje pasada como parámetro.
    ''' </summary>
    ''' <param name="ex">Excepción a formatear.</param>
    ''' <returns>Una cadena de texto.</returns>
    Public Shared Function FormatearError(ByVal ex As Exception, ByVal bStack As Boolean) As String
        ' Nothing in gives Nothing out. Otherwise the outer exception is formatted first, then
        ' each inner exception down to GetBaseException, separated by a line of asterisks.
        Dim strResultadoFinal As String = Nothing
        Dim strDelimitador As String = Environment.NewLine

        If Not ex Is Nothing Then

            ' Primera excepcion.
            strResultadoFinal = strResultadoFinal & DesplegarDetalles(ex, bStack)

            ' Hay InnerException.
            If (Not ex Is ex.GetBaseException) Then
                ' The loop stops at the base exception, whose InnerException is Nothing, so it
                ' never steps past the end of the chain.
                Do
                    ex = ex.InnerException
                    If Not ex Is Nothing Then
                        strResultadoFinal = strResultadoFinal & "**************************************************" & strDelimitador
                        strResultadoFinal = strResultadoFinal & DesplegarDetalles(ex, bStack)
                    End If
                Loop While (Not ex Is ex.GetBaseException)
            End If
        End If
        Return strResultadoFinal
    End Function

    ''' <summary>
    ''' Recupera el stack de excepciones anidadas
    ''' </summary>
    ''' <param name="ex">Excepción a formatear.</param>
    ''' <returns>Una cadena de texto.</returns>
    Public Shared Function ObtenerErroresAnidados(ByVal ex As Exception) As String
        ' This is the same walk as FormatearError but writes only the messages, each followed by
        ' ". " and a line break. An outer "A" wrapping "B" gives "A. " and "B. " on two lines.
        Dim strResultadoFinal As String = Nothing
        Dim strDelimitador As String = Environment.NewLine

        If Not ex Is Nothing Then

            ' Primera excepcion.
            strResultadoFinal = strResultadoFinal & ex.Message & ". " & strDelimitador

            ' Hay InnerException.
            If (Not ex Is ex.GetBaseException) Then
                Do
                    ex = ex.InnerException
                    If Not ex Is Nothing Then
                        strResultadoFinal = strResultadoFinal & ex.Message & ". " & strDelimitador
                    End If
                Loop While (Not ex Is ex.GetBaseException)
            End If
        End If
        Return strResultadoFinal
    End Function

    ''' <summary>
    ''' Se gestiona si el campo que se quiere obtener es otra cosa aparte de una cadena
    ''' de texto o numérico, ya que si se quiere guardar un null en una base de datos es
    ''' necesario que el parámetro sea del tipo DBNull para que de error.
    ''' </summary>
    ''' <param name="r">IDataReader con el cursor posicionado en el registro donde esta el atributo a acceder.</param>
    ''' <param name="nombre">Nombre del atributo al que se quiere acceder.</param>
    ''' <returns>Un objeto tipo valor o REFERENCIA asociado al atributo del IDataReader o null</returns>
    Public Shared Function Convierte(ByVal r As IDataRecord, ByVal nombre As String) As Object

        ' The column is read by name on every check. DBNull and a null SqlGuid both become
        ' Nothing, and a non-null SqlGuid is returned as a plain Guid. Any other value is returned
        ' as read.
        If TypeOf r(nombre) Is System.DBNull Then
            Return Nothing
        ElseIf TypeOf r(nombre) Is System.Data.SqlTypes.SqlGuid Then
            Dim valor As System.Data.SqlTypes.SqlGuid = CType(r(nombre), Data.SqlTypes.SqlGuid)
            If valor.IsNull Then
                Return Nothing
            Else
                Return valor.Value
            End If
        Else
            Return r(nombre)
        End If


    End Function

    ''' <summary>
    ''' Se gestiona si el campo que se quiere obtener es otra cosa aparte de una cadena
    ''' de texto o numérico, ya que si se quiere guardar un null en una base de datos es
    ''' necesario que el parámetro sea del tipo DBNull para que de error.
    ''' </summary>
    ''' <param name="r">IDataReader con el cursor posicionado en el registro donde esta el atributo a acceder.</param>
    ''' <param name="nombre">Nombre del atributo al que se quiere acceder.</param>
    ''' <returns>Un objeto tipo valor o REFERENCIA asociado al atributo del IDataReader o null</returns>
    Public Shared Function Convierte(ByVal r As DataRow, ByVal nombre As String) As Object

        ' DataRow.IsNull covers DBNull. This overload does no SqlGuid unwrapping.
        If r.IsNull(nombre) Then
            Return Nothing
        Else
            Return r(nombre)
        End If

    End Function

    ''' <summary>
    ''' Se gestiona que el campo que se quiere obtener es posible que de error si es necesario que el parámetro sea del tipo DBNull 
    ''' para que de error.
    ''' </summary>
    ''' <param name="r">Objeto</param>    
    ''' <returns>Un objeto tipo valor o REFERENCIA o null</returns>
    Public Shared Function Convierte(ByVal r As Object) As Object

        ' These are the same rules as the IDataRecord overload, applied to a value already read.
        If TypeOf r Is System.DBNull Then
            Return Nothing
        ElseIf TypeOf r Is System.Data.SqlTypes.SqlGuid Then
            Dim valor As System.Data.SqlTypes.SqlGuid = CType(r, Data.SqlTypes.SqlGuid)
            If valor.IsNull Then
                Return Nothing
            Else
                Return valor.Value
            End If
        Else
            Return r
        End If


    End Function

    ''' *****************************************************************************
    ''' <summary>Toma un atributo de tipo XML de una base de datos y lo interpreta como un XmlReader.</summary>
    ''' <param name="r">DataReader con el cursor posicionado en el registro donde se encuentra el campo que tiene 'columna' como Id de columna.</param>
    ''' <param name="columna">Columna donde se encuentra el campo de tipo XML.</param>
    ''' <returns>Un XmlReader relacionado con el atributo leido de la base de datos.</returns>
    ''' *****************************************************************************
    Public Shared Function ConvierteSqlXml(ByVal r As IDataRecord, ByVal columna As Integer) As System.Xml.XmlReader
        Dim objSqlXml As SqlTypes.SqlXml = Nothing

        Try

            ' r must be a SqlDataReader. TryCast yields Nothing for any other IDataRecord, and the
            ' next call then throws. DBNull is checked first, so a null column returns Nothing.
            If TypeOf r(columna) Is System.DBNull Then
                Return Nothing
            End If

            objSqlXml = TryCast(r, SqlClient.SqlDataReader).GetSqlXml(columna)
            If Not objSqlXml Is Nothing Then
                ' The returned reader belongs to the caller, who must close it.
                Return objSqlXml.CreateReader
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' *****************************************************************************
    ''' <summary>Toma un atributo de tipo XML de una base de datos y lo interpreta como una cadena de Xml.</summary>
    ''' <param name="r">DataReader con el cursor posicionado en el registro donde se encuentra el campo que tiene 'columna' como Id de columna.</param>
    ''' <param name="columna">Columna donde se encuentra el campo de tipo XML.</param>
    ''' <returns>Una cadena de caracteres con el XML almacenado en el campo de la base de datos.</returns>
    ''' *****************************************************************************
    Public Shared Function ConvierteTextoSqlXml(ByVal r As IDataRecord, ByVal columna As Integer) As String
        Dim objSqlXml As SqlTypes.SqlXml = Nothing
        Dim objXmlReader As XmlReader = Nothing

        Try

            If TypeOf r(columna) Is System.DBNull Then
                Return Nothing
            End If

            objSqlXml = TryCast(r, SqlClient.SqlDataReader).GetSqlXml(columna)
            If Not objSqlXml Is Nothing Then
                objXmlReader = objSqlXml.CreateReader
                ' Read moves to the first node, and ReadOuterXml returns that node with its
                ' content. Only the first top-level node of a fragment is returned.
                objXmlReader.Read()

                Return objXmlReader.ReadOuterXml
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Throw
        Finally
            If Not objXmlReader Is Nothing Then
                ' The reader is closed on every path, including when an exception is rethrown.
                objXmlReader.Close()
            End If
        End Try

    End Function

    Public Shared Function ConvierteImage(ByVal r As IDataReader, ByVal nombre As String) As MemoryStream

        If TypeOf r(nombre) Is System.DBNull Then
            Return Nothing
        Else

            Dim longStart As Long = 0
            ' With a Nothing buffer, GetBytes returns the field length. VB array bounds are upper
            ' bounds, so 1 is subtracted: 100 bytes give objArr(99), an array of 100. A
            ' zero-length value gives an empty array. Lengths above Integer.MaxValue overflow in
            ' CInt.
            Dim longBufferSize As Long = r.GetBytes(r.GetOrdinal(nombre), 0, Nothing, Integer.MaxValue, 0) - 1

            Dim objArr(CInt(longBufferSize)) As Byte
            longStart = r.GetBytes(r.GetOrdinal(nombre), 0, objArr, 0, objArr.Length)

            Dim objStream As New MemoryStream(objArr)
            ' This Read leaves Position at the end, so a caller must set Position to 0 before
            ' reading the returned stream.
            objStream.Read(objArr, 0, objArr.Length)

            Try
                Return objStream
            Catch objException As System.ArgumentException
                Return Nothing
            End Try

        End If

    End Function

    Public Shared Function ObtieneValor(ByVal objCampo As Object) As Object

        ' Only DBNull is mapped to Nothing; SqlGuid and other Sql types are returned unchanged.
        If TypeOf objCampo Is System.DBNull Then
            Return Nothing
        End If

        Return objCampo
    End Function

    Public Shared Function ArrayBytesToString(ByVal Bytes() As Byte) As String
        Dim stResultado As String

        ' Encoding.Default is the system ANSI code page, so the same bytes can decode differently
        ' on machines with different regional settings. Passing Nothing throws
        ' ArgumentNullException.
        ' Con codificación por defecto ANSI.
        stResultado = System.Text.Encoding.Default.GetString(Bytes)
        Return stResultado
    End Function

    ''' *****************************************************************************
    ''' <summary>
    ''' Dado un array de bytes, lo convierte a una cadena codificándolo de forma apropiada.
    ''' </summary>
    ''' *****************************************************************************
    Public Shared Function ArrayBytesToString(ByVal Bytes() As Byte, ByVal eCodificacion As EEncoding) As String
        Dim stResultado As String

        stResultado = Nothing
        Try
            ' Values outside the listed cases fall back to Encoding.Default, the system ANSI code
            ' page.
            Select Case eCodificacion
                Case EEncoding.ASCII
                    stResultado = System.Text.Encoding.ASCII.GetString(Bytes)

                Case EEncoding.BIGENDIANUNICODE
                    stResultado = System.Text.Encoding.BigEndianUnicode.GetString(Bytes)

                Case EEncoding.DEFAULT
                    ' Con codificación por defecto ANSI.
                    stResultado = System.Text.Encoding.Default.GetString(Bytes)

                Case EEncoding.UNICODE
                    stResultado = System.Text.Encoding.Unicode.GetString(Bytes)

                Case EEncoding.UTF7
                    stResultado = System.Text.Encoding.UTF7.GetString(Bytes)

                Case EEncoding.UTF8
                    stResultado = System.Text.Encoding.UTF8.GetString(Bytes)

                Case Else
                    stResultado = System.Text.Encoding.Default.GetString(Bytes)
            End Select

        Catch ex As Exception
            Throw
        End Try
        Return stResultado
    End Function

    ''' *****************************************************************************
    ''' <summary>
    ''' Pasa una cadena a un array de bytes
    ''' </summary>
    ''' <param name="stCadena">Cadena a pasar a otro formato</param>
    ''' <returns>El array de Bytes</returns>
    ''' *****************************************************************************
    Public Shared Function StringToArrayBytes(ByVal stCadena As String) As Byte()
        ' This uses the system ANSI code page. ArrayBytesToString with no encoding reverses it on
        ' the same machine.
        Return System.Text.Encoding.Default.GetBytes(stCadena)
    End Function

    ''' *****************************************************************************
    ''' <summary>
    ''' Pasa una cadena a un array de bytes codificandola de forma apropiada.
    ''' </summary>
    ''' <param name="stCadena">Cadena a pasar a otro formato</param>
    ''' <returns>El array de Bytes</returns>
    ''' *****************************************************************************
    Public Shared Function StringToArrayBytes(ByVal stCadena As String, ByVal eCodificacion As EEncoding) As Byte()
        Try
            Select Case eCodificacion
                Case EEncoding.ASCII
                    Return System.Text.Encoding.ASCII.GetBytes(stCadena)

                Case EEncoding.BIGENDIANUNICODE
                    Return System.Text.Encoding.BigEndianUnicode.GetBytes(stCadena)

                Case EEncoding.DEFAULT
                    Return System.Text.Encoding.Default.GetBytes(stCadena)

                Case EEncoding.UNICODE
                    Return System.Text.Encoding.Unicode.GetBytes(stCadena)

                Case EEncoding.UTF7
                    Return System.Text.Encoding.UTF7.GetBytes(stCadena)

                Case EEncoding.UTF8
                    Return System.Text.Encoding.UTF8.GetBytes(stCadena)

                Case Else
                    Return System.Text.Encoding.Default.GetBytes(stCadena)
            End Select

        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Shared Function StringToMemoryStream(ByVal stCadena As String) As MemoryStream
        Dim arByte() As Byte
        Dim Encod As New System.Text.ASCIIEncoding()

        Try
            ' ASCII encoding turns every character above 127 into "?", so "año" becomes "a?o". The
            ' returned stream starts at position 0.
            arByte = Encod.GetBytes(stCadena)
            Return New MemoryStream(arByte)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Shared Function MemoryStreamToString(ByVal oStream As MemoryStream) As String
        Dim stResultado As String = Nothing

        Try
            If Not oStream Is Nothing Then
                ' Position is reset so the whole content is read, wherever the caller left it.
                ' Disposing the StreamReader also closes oStream, so the caller cannot use it
                ' afterwards. StreamReader decodes as UTF-8 unless a byte order mark says
                ' otherwise.
                oStream.Position = 0

                Using oReader As New StreamReader(oStream)
                    stResultado = oReader.ReadToEnd
                    oReader.Close()
                End Using
            End If
        Catch ex As Exception
            Throw
        End Try
        Return stResultado
    End Function

    Public Shared Function StreamToArrayBytes(ByVal oStream As System.IO.Stream) As Byte()
        Dim arResultado() As Byte = Nothing

        Try
            If Not oStream Is Nothing Then
                ' Using disposes the caller's stream on exit, and the stream must be seekable for
                ' Position and Length. An empty stream gives ReDim(-1), a zero-length array. A
                ' length above Integer.MaxValue overflows in CInt.
                Using objStream As Stream = oStream
                    With objStream
                        .Position = 0
                        ReDim arResultado(CInt(.Length - 1))

                        ' Cargar los datos del stream en el array de bytes
                        .Read(arResultado, 0, arResultado.Length)
                    End With
                End Using
            End If

        Catch ex As Exception
            Throw
        End Try

        Return arResultado
    End Function

    Public Shared Function FileStreamToMemoryStream(ByVal pobjFileStream As System.IO.FileStream) As System.IO.MemoryStream
        Dim arByte() As Byte
        Dim oMemStream As MemoryStream = Nothing
        Dim oReader As BinaryReader

        Try
            ' Nothing in gives Nothing out. Disposing the BinaryReader also closes pobjFileStream.
            ' The copy is read from the start of the file whatever its current position, and the
            ' result is rewound to 0.
            If Not pobjFileStream Is Nothing Then
                oMemStream = New MemoryStream(CInt(pobjFileStream.Length))
                oReader = New BinaryReader(pobjFileStream)
                Using oReader
                    oReader.BaseStream.Position = 0
                    arByte = oReader.ReadBytes(CInt(pobjFileStream.Length))
                    With oMemStream
                        .Write(arByte, 0, CInt(pobjFileStream.Length))
                        .Position = 0
                    End With
                    oReader.Close()
                End Using
            End If

        Catch ex As Exception
            Throw
        End Try

        Return oMemStream
    End Function

    Public Shared Function FormatoFechaLocal() As Globalization.DateTimeFormatInfo

        Return moFormatoFechaLocal

    End Function

    ''' <summary>
    ''' Indica si una fecha es correcta
    ''' </summary>
    ''' <param name="fecha">Cadena con la fecha que se quiere comprobar.</param>
    Public Shared Function IsDate(ByVal fecha As String) As Boolean
        Dim dateValue As Date

        ' TryParse uses the current thread culture, so whether "13/02/2020" is a date depends on
        ' it. Nothing returns False.
        Return Date.TryParse(fecha, dateValue)
    End Function

    ''' *****************************************************************************
    ''' <summary>Ejecuta un fichero.</summary>
    ''' <param name="pstrFichero">Ruta del fichero que se quiere ejecutar.</param>
    ''' *****************************************************************************
    Public Shared Sub EjecutarFichero(ByVal pstrFichero As String)
        EjecutarFichero(pstrFichero, Nothing, ProcessWindowStyle.Normal, False, Nothing)
    End Sub

    ''' *****************************************************************************
    ''' <summary>Ejecuta un fichero.</summary>
    ''' <param name="pstrFichero">Ruta del fichero que se quiere ejecutar.</param>
    ''' <param name="pstrParametros">Parámetros que se quieren pasar al fichero.</param>
    ''' *****************************************************************************
    Public Shared Sub EjecutarFichero(ByVal pstrFichero As String, ByVal pstrParametros As String)
        EjecutarFichero(pstrFichero, pstrParametros, ProcessWindowStyle.Normal, False, Nothing)
    End Sub

    ''' *****************************************************************************
    ''' <summary>Ejecuta un fichero.</summary>
    ''' <param name="pstrFichero">Ruta del fichero que se quiere ejecutar.</param>
    ''' <param name="pstrParametros">Parámetros que se quieren pasar al fichero.</param>
    ''' <param name="penuVentana">Tipo de ventana que se utilizará.</param>
    ''' *****************************************************************************
    Public Shared Sub EjecutarFichero(ByVal pstrFichero As String, ByVal pstrParametros As String, ByVal penuVentana As ProcessWindowStyle)
        EjecutarFichero(pstrFichero, pstrParametros, penuVentana, False, Nothing)
    End Sub

    ''' *****************************************************************************
    ''' <summary>Ejecuta un fichero.</summary>
    ''' <param name="pstrFichero">Ruta del fichero que se quiere ejecutar.</param>
    ''' <param name="pstrParametros">Parámetros que se quieren pasar al fichero.</param>
    ''' <param name="penuVentana">Tipo de ventana que se utilizará.</param>
    ''' <param name="pbolShellSistema">Shell que se utilizará.</param>
    ''' *****************************************************************************
    Public Shared Sub EjecutarFichero(ByVal pstrFichero As String, ByVal pstrParametros As String, ByVal penuVentana As ProcessWindowStyle, ByVal pbolShellSistema As Boolean)
        EjecutarFichero(pstrFichero, pstrParametros, penuVentana, pbolShellSistema, Nothing)
    End Sub

    ''' *****************************************************************************
    ''' <summary>Ejecuta un fichero.</summary>
    ''' <param name="pstrFichero">Ruta del fichero que se quiere ejecutar.</param>
    ''' <param name="pstrParametros">Parámetros que se quieren pasar al fichero.</param>
    ''' <param name="penuVentana">Tipo de ventana que se utilizará.</param>
    ''' <param name="pbolShellSistema">Shell que se utilizará.</param>
    ''' <param name="pstrResultado">Resultado de la ejecucion del fichero. Si se pasa un Nothing no se cogera el resultado.</param>
    ''' *****************************************************************************
    Public Shared Sub EjecutarFichero(ByVal pstrFichero As String, ByVal pstrParametros As String, ByVal penuVentana As ProcessWindowStyle, ByVal pbolShellSistema As Boolean, ByRef pstrResultado As String)
        ' Passing String.Empty in pstrResultado captures standard output and waits for exit, while
        ' Nothing starts the process without waiting. Standard output is redirected only when the
        ' result is asked for, so nothing blocks on an output pipe that nobody reads. The system
        ' shell cannot redirect it: with pbolShellSistema the result stays as passed in.
        Dim objProceso As Process = Nothing

        Try
            objProceso = New Process
            With objProceso.StartInfo
                .FileName = pstrFichero
                .Arguments = pstrParametros
                .WindowStyle = penuVentana
                .UseShellExecute = pbolShellSistema
                .RedirectStandardOutput = pstrResultado IsNot Nothing AndAlso Not pbolShellSistema
            End With

            With objProceso
                .Start()
                ' Si es pasado un parametro de resultado
                If Not pstrResultado Is Nothing Then
                    ' Output is read to the end before WaitForExit. Waiting first could block once
                    ' the child fills the output pipe.
                    If Not pbolShellSistema Then pstrResultado = .StandardOutput.ReadToEnd
                    .WaitForExit()
                End If
            End With

        Catch ex As Exception
            Throw
        Finally
            If Not objProceso Is Nothing Then
                objProceso.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Devuelbe True si ya existe una instancia del proceso 
    ''' </summary>
    ''' <returns>lógico</returns>
    Public Shared Function PrevInstance() As Boolean
        Dim id As Int32
        ' GetUpperBound(0) is the process count minus one, so any value above 0 means at least one
        ' other process with the same name. Otherwise the function returns the default False.
        id = System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName).GetUpperBound(0)
        If id > 0 Then Return True
    End Function

    ''' <summary>
    ''' Devuelbe un número con el número de instancias iguales abiertas
    ''' </summary>
    ''' <returns>número</returns>
    Public Shared Function NumPrevInstance() As Int32
        ' This is the count of other processes with this name, 0 when only this one runs.
        ' Processes of other programs that share the name are counted too.
        Return System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName).GetUpperBound(0)
    End Function

#End Region

#Region "METODOS PRIVADOS"

    ''' <summary>
    ''' Obtiene el detalle de una excepción.
    ''' </summary>
    ''' <param name="ex">Excepción a formatear.</param>
    ''' <param name="bStack">Indica si se incluye la información del stack.</param>
    ''' <returns>Una cadena de texto.</returns>
    Private Shared Function DesplegarDetalles(ByVal ex As Exception, ByVal bStack As Boolean) As String
        Dim sbResultado As System.Text.StringBuilder = Nothing
        Dim strProveedor As String = Nothing
        Dim strDelimitador As String = Environment.NewLine

        If Not ex Is Nothing Then
            sbResultado = New System.Text.StringBuilder()
            With sbResultado
                ' For a SqlException the per-error server details replace the generic block. Type,
                ' source and stack are then not written, even when bStack is True.
                strProveedor = ComprobarExcepcionesProveedores(ex)
                If Not String.IsNullOrEmpty(strProveedor) Then
                    .Append(strProveedor)
                Else
                    .Append("MENSAJE: " & ex.Message & strDelimitador)
                    .Append("TIPO: " & ex.GetType().ToString() & strDelimitador)
                    If Not ex.Source Is Nothing Then
                        .Append("FUENTE: " & ex.Source & strDelimitador)
                    End If
                    If Not ex.TargetSite Is Nothing Then
                        .Append("METODO: " & ex.TargetSite.ToString() & strDelimitador)
                    End If
                    If bStack Then
                        .Append("INFORMACIÓN DEL STACK: " & ex.StackTrace & strDelimitador)
                    End If
                End If
            End With
        End If
        Return sbResultado.ToString()
    End Function

    ''' <summary>
    ''' Obtiene el detalle de las excepciones propias de los proveedores de datos.
    ''' </summary>
    ''' <param name="ex">Excepción a comprobar.</param>
    ''' <returns>Una cadena de texto o Nothing si no es una excepción de un proveedor.</returns>
    Private Shared Function ComprobarExcepcionesProveedores(ByVal ex As Exception) As String
        Dim objSqlException As SqlException
        Dim objSqlError As SqlError
        Dim strResultado As String = Nothing
        Dim strDelimitador As String = Environment.NewLine

        objSqlException = Nothing
        objSqlError = Nothing
        ' Any other exception returns Nothing, which DesplegarDetalles treats as having no
        ' provider details. Each SqlError is followed by a line of asterisks.
        If TypeOf ex Is SqlException Then
            objSqlException = CType(ex, SqlException)
            For Each objSqlError In objSqlException.Errors
                strResultado = strResultado & DesplegarDetallesSqlServer(objSqlError)
                strResultado = strResultado & "**************************************************" & strDelimitador
            Next
        End If
        Return strResultado
    End Function

    ''' <summary>
    ''' Obtiene el detalle de un error de SQL Server.
    ''' </summary>
    ''' <param name="ex">Error a formatear.</param>
    ''' <returns>Una cadena de texto.</returns>
    Private Shared Function DesplegarDetallesSqlServer(ByVal ex As SqlError) As String
        Dim sbResultado As System.Text.StringBuilder = Nothing
        Dim strDelimitador As String = Environment.NewLine

        If Not ex Is Nothing Then
            sbResultado = New System.Text.StringBuilder()
            With sbResultado
                .Append("MENSAJE: " & ex.Message & strDelimitador)
                .Append("TIPO: " & ex.GetType().ToString() & strDelimitador)
                .Append("FUENTE: " & ex.Source & strDelimitador)
                .Append("NUMERO: " & ex.Number.ToString() & strDelimitador)
                .Append("ESTADO: " & ex.State.ToString() & strDelimitador)
                ' Class is a reserved word in VB, hence the brackets; it holds the severity level.
                .Append("SEVERIDAD: " & ex.[Class].ToString() & strDelimitador)
                .Append("SERVIDOR: " & ex.Server & strDelimitador)
                .Append("PROCEDIMIENTO: " & ex.Procedure & strDelimitador)
                .Append("NUMERO LINEA: " & ex.LineNumber.ToString() & strDelimitador)
            End With
        End If
        Return sbResultado.ToString()
    End Function

#End Region

End Class
