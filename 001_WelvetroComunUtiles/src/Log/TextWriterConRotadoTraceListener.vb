Option Strict On
Option Explicit On 

#Region " Imports "
Imports System.Diagnostics
Imports System.IO
Imports Welvetro.Comun.Utiles.IO
#End Region

Namespace Log
    ''' <summary>
    '''     Clase serializable que implementa el elemento de configuración del
    '''     Logging creado a partir de la serialización de las clases de Listeners
    '''     por defecto del Framework de .NET en la que se generalizan los métodos
    '''     de Trazado y que son:
    '''     <para>
    '''         <see cref="ConsoleTraceListener">ConsoleTraceListener</see>:
    '''             Escribe la salida en la Salida de Errores de la Consola.
    '''         <see cref="DefaultTraceListener">DefaultTraceListener</see>:
    '''             Escribe la salida con el ListenerTrace por defecto del
    '''             <see cref="Debug">Debug</see> y <see cref="Trace">Trace</see>.
    '''         <see cref="DelimitedListTraceListener">
    '''                 DelimitedListTraceListener</see>.
    '''         <see cref="EventLogTraceListener">EventLogTraceListener</see>.
    '''         <see cref="TextWriterTraceListener">TextWriterTraceListener</see>.
    '''     </para>
    ''' <para>
    ''' Los métodos añadidos por esta Clase apectan principalmente a la escritura
    ''' en Ficheros de Texto, en la que se ha añadido el manejo de la gestión del
    ''' Rotado de los ficheros con, al menos, las siguientes directrices:
    ''' <list type="">
    '''     <item>Rotado por Tamaño.</item>
    '''     <item>Rotado por Números Limitado.</item>
    '''     <item>Rotado por Días.</item>
    '''     <item>Rotado por Meses.</item>
    ''' </list>
    ''' El Constructor bastará incluir la llamada al ensamblado en el perfil de 
    ''' configuración de las aplicaciones para añadirlo como elemento de traza, así
    ''' como las configuraciones que se desean.
    ''' </para>
    ''' </summary>
    ''' <remarks>
    '''     El formato de uso de los parámetros para este Listener Producto (Clase) es
    '''     la siguiente:
    '''     <para>&lt;add name="listener-name"
    '''          type="Welvetro.Comun.Utiles.Log.TextWriterConRotadoTraceListener, Welvetro.Comun.Utiles, Version=1.2.2002.xxx, Culture=neutral, PublicKeyToken=xxxxxxxxxxxxxxxx"
    '''          initializeData="myapp.log|ModoRotado|TamanioAutoRotado|NumeroMaximoRotaciones|FlushAutomatico"
    '''     /&gt;</para>
    ''' </remarks>
    Public Class TextWriterConRotadoTraceListener
        Inherits TextWriterTraceListener

        'Auxiliares para comprobar la necesidad del rotado.
        Private mlngTamanioActual As Long                                      'Variable para comporbar el Tamaño en sucesivas operaciones de escritura.
        ''' <summary>
        ''' In the date modes, this holds the period the open file belongs to. It is passed on as
        ''' the archive date and only afterwards reset to now.
        ''' </summary>
        Private mdatFechaFicheroActual As DateTime                             'Variable para comprobar la fecha del Fichero.
        ''' <summary>
        ''' Compared against a count of characters written, not bytes.
        ''' </summary>
        Private mlngTopeTamanio As Long                         'Tamaño de corte de Rotado.
        Private mbolAutoFlush As Boolean

        'Datos de Configuración del Listener de Trazado
        Private mintNumeroRotaciones As Integer
        Private mstrPathFichero As String
        Private mintModoRotado As TratamientoFicheros.ModoRotado

        'Constantes.
        Public Const kPATHFICHERO As Integer = 0
        ''' <summary>
        ''' Positions of each field inside the "|"-separated initializeData.
        ''' </summary>
        Public Const kMODOROTADO As Integer = 1
        Public Const kTAMANIOFICHERO As Integer = 2
        Public Const kNUMEROROTACIONES As Integer = 3
        Public Const kAUTOFLUSH As Integer = 4

        'Locales.
        ''' <summary>
        '''     Valor auxiliar para la indicación del valor nulo de DateTime.EqualNow
        ''' </summary>
        ''' <remarks>
        '''     <para>Variable Estática.</para>
        '''     <para>Función Interna.</para>
        ''' </remarks>
        Private Shared mdatFechaNula As DateTime

#Region " Constructores "
        ''' <summary>Hace una llamada base al framework.</summary>
        ''' <remarks>
        '''     La Herencia de este tipo Listener desde el framework obliga a incluir, como
        '''     mínimo, un constructor. Este es inimportante y no hace otra cosa que llamar
        '''     al constructor base.
        ''' </remarks>
        Public Sub New()
        End Sub

        ''' <summary>
        '''     Constructor de la Clase que acepta como parámetros un listado de configuraciones.
        ''' </summary>
        ''' <param name="initializeData">
        '''     El listado de configuraciones es de cadenas de texto separados por el carácter "|".
        ''' </param>
        ''' <remarks>
        '''     El listado de variables ordenadas es la siguiente:
        '''     <list type="bullet">
        '''         <item>Path del Fichero de Salida.
        '''         <item>Modo de Rotado.
        '''         <item>Tamaño del Modo de Autorotado.
        '''         <item>Número de Rotaciones.
        '''         <item>Modo de Autoborrado.
        '''     </list>
        '''     El Constructor tiene algunas características que lo funcionamiento de manera 
        '''     diferente a otros tipos de <see cref="Listener">Listener</see>, como son:
        '''     <list type="Bullet">
        '''         <item>
        '''             Crea el Path del Fichero si éste no es absoluto.
        '''         </item>
        '''         <item>
        '''             Si el Proceso está instanciado más de una vez, se añade al final del
        '''             nombre del fichero el texto "_Instance#" seguido de la fecha y hora
        '''             actuales. En razón a este uso se evite el caracter almohadilla para
        '''             ser usados en fechas.
        '''         </item>
        '''     </list>
        ''' </remarks>
        Public Sub New(ByVal initializeData As String)
            Dim lstrParametros() As String

            ' Concatenating with String.Empty turns Nothing into "", so Split does not fail when
            ' initializeData is missing.
            lstrParametros = (String.Empty & initializeData).Split("|".ToCharArray)

            ' Any count other than exactly five fields leaves the listener unconfigured, and no
            ' writer is opened here. Example: "logs\app.log|2|1048576|5|True".
            If lstrParametros.Length = 5 Then               'Chequeamos que tiene TODOS los parámetros necesarios para que funcione correctamente.

                'Datos de Configuración del Listener de Trazado
                mstrPathFichero = TratamientoFicheros.CalculaRutaAbsoluta(lstrParametros(kPATHFICHERO))
                ' When Funciones.NumPrevInstance() is above zero, a suffix is appended after the
                ' extension, giving for example app.log_Instance#yyyyMMddHHmmss, so this instance
                ' writes to its own file name.
                If Funciones.NumPrevInstance() > 0 Then
                    mstrPathFichero = mstrPathFichero & "_Instance#" & DateTime.Now.ToString("yyyyMMddHHmmss")
                End If
                ' CInt and CBool throw InvalidCastException when a field is not number or boolean
                ' text, and the constructor then fails.
                mintModoRotado = CType(CInt(lstrParametros(kMODOROTADO)), TratamientoFicheros.ModoRotado)
                mintNumeroRotaciones = CInt(lstrParametros(kNUMEROROTACIONES))
                mlngTopeTamanio = CInt(lstrParametros(kTAMANIOFICHERO))
                mbolAutoFlush = CBool(lstrParametros(kAUTOFLUSH))

                If mstrPathFichero <> "" Then
                    'Establecemos variables para el Manejo del Rotado del Fichero.
                    Select Case mintModoRotado
                        Case TratamientoFicheros.ModoRotado.PorDia, _
                             TratamientoFicheros.ModoRotado.PorMesAnio, _
                             TratamientoFicheros.ModoRotado.PorHora
                            ' The existing file's creation date seeds the current period, so a
                            ' file left over from an earlier day, hour or month is rotated by the
                            ' CompruebaRotado call below. A missing file returns the default Date,
                            ' which equals the never-assigned mdatFechaNula, and now is used
                            ' instead.
                            mdatFechaFicheroActual = TratamientoFicheros.FechaCreacionFichero(mstrPathFichero)
                            If mdatFechaFicheroActual.Equals(mdatFechaNula) Then
                                mdatFechaFicheroActual = FechaHora.ZonaHoraria.Now
                            End If
                        Case TratamientoFicheros.ModoRotado.PorTamanio
                            mintNumeroRotaciones = 0 'Lo asignamos a cero ya que no es de interés.
                            mlngTamanioActual = TratamientoFicheros.TamanioFichero(mstrPathFichero)
                        Case TratamientoFicheros.ModoRotado.PorTamanioyNumero
                            ' In both size modes counting starts from the bytes already on disk,
                            ' so after a restart the file keeps growing toward the same limit.
                            mlngTamanioActual = TratamientoFicheros.TamanioFichero(mstrPathFichero)
                    End Select

                    'Rotado del Fichero de Log (si hay alguna necesidad será deitado).
                    CompruebaRotado()

                    'Abrimos el StreamWriterFichero de trabajo si no está ya abierto.
                    If Writer Is Nothing Then
                        ' Opened only after the startup rotation, so the file is not held open
                        ' while it is copied, moved or emptied. True appends to any content that
                        ' remains.
                        Writer = New StreamWriter(mstrPathFichero, True)
                    End If
                End If
            End If
        End Sub

        Public Sub New(ByVal stream As Stream)
            MyBase.New(stream)
        End Sub

        Public Sub New(ByVal stream As Stream, ByVal name As String)
            MyBase.New(stream, name)
        End Sub

        Public Sub New(ByVal writer As TextWriter)
            MyBase.New(writer)
        End Sub

        Public Sub New(ByVal writer As TextWriter, ByVal name As String)
            MyBase.New(writer, name)
        End Sub

        Public Sub New(ByVal filename As String, ByVal name As String)
            MyBase.New(filename, name)
        End Sub
#End Region 'Constructores

#Region " Métodos de Clase "
        ''' <summary>
        '''     Compruebla la Necesidad del Rotado y la Lanza en caso de ser necesario,
        '''     atendiendo al modo de rotado indicado en <see cref="Me.ModoRotado">Me.ModoRotado</see>.
        ''' </summary>
        ''' <remarks>
        '''     <para>Rutina Interna.</para>
        ''' </remarks>
        Private Sub CompruebaRotado()
            ' The decision is made first, then the rotation. The writer has to be closed before
            ' the file is copied, moved or truncated, and it is reopened in append mode
            ' afterwards.
            Dim bolRotar As Boolean
            Dim objDatosRotado As TratamientoFicheros.DatosRotado

            objDatosRotado = Nothing

            Select Case mintModoRotado
                Case TratamientoFicheros.ModoRotado.PorDia
                    ' Rotates when the day of the month or the month changes. The archive gets the
                    ' date of the period that is ending.
                    If FechaHora.ZonaHoraria.Now.Day <> mdatFechaFicheroActual.Day OrElse _
                       FechaHora.ZonaHoraria.Now.Month <> mdatFechaFicheroActual.Month Then

                        bolRotar = True
                        objDatosRotado = New TratamientoFicheros.DatosRotado(pdatFechaRotacion:=mdatFechaFicheroActual, _
                                                                             pintNumeroRotaciones:=mintNumeroRotaciones)

                        mdatFechaFicheroActual = FechaHora.ZonaHoraria.Now
                    End If
                Case TratamientoFicheros.ModoRotado.PorHora
                    ' A change of hour, day or month triggers rotation.
                    If FechaHora.ZonaHoraria.Now.Hour <> mdatFechaFicheroActual.Hour OrElse _
                       FechaHora.ZonaHoraria.Now.Day <> mdatFechaFicheroActual.Day OrElse _
                       FechaHora.ZonaHoraria.Now.Month <> mdatFechaFicheroActual.Month Then

                        bolRotar = True
                        objDatosRotado = New TratamientoFicheros.DatosRotado(pdatFechaRotacion:=mdatFechaFicheroActual, _
                                                                             pintNumeroRotaciones:=mintNumeroRotaciones)

                        mdatFechaFicheroActual = FechaHora.ZonaHoraria.Now
                    End If
                Case TratamientoFicheros.ModoRotado.PorMesAnio
                    ' A change of month or year triggers rotation.
                    If FechaHora.ZonaHoraria.Now.Month <> mdatFechaFicheroActual.Month OrElse _
                       FechaHora.ZonaHoraria.Now.Year <> mdatFechaFicheroActual.Year Then

                        bolRotar = True
                        objDatosRotado = New TratamientoFicheros.DatosRotado(pdatFechaRotacion:=mdatFechaFicheroActual, _
                                                                             pintNumeroRotaciones:=mintNumeroRotaciones)

                        mdatFechaFicheroActual = FechaHora.ZonaHoraria.Now
                    End If
                Case TratamientoFicheros.ModoRotado.PorTamanio, _
                     TratamientoFicheros.ModoRotado.PorTamanioyNumero
                    ' Checked before the current message is counted, so a file can exceed the
                    ' limit by one message. Example: limit 100 and count 90, a 30-character write
                    ' brings it to 120, and rotation happens on the next write.
                    If mlngTamanioActual >= mlngTopeTamanio Then
                        bolRotar = True
                        ' Reset because the live file is empty after rotation.
                        mlngTamanioActual = 0
                        objDatosRotado = New TratamientoFicheros.DatosRotado(pdatFechaRotacion:=mdatFechaFicheroActual, _
                                                                             pintNumeroRotaciones:=mintNumeroRotaciones)
                    End If
            End Select

            If bolRotar Then
                If Writer IsNot Nothing Then
                    Writer.Close()
                End If

                TratamientoFicheros.RotaFichero(PathyNombreFichero:=mstrPathFichero, pintModoRotado:=mintModoRotado, pobjDatosRotado:=objDatosRotado)

                Writer = New StreamWriter(mstrPathFichero, True)
            End If
        End Sub

        Public Overrides Sub Write(ByVal message As String)
            ' Rotation is checked before writing, so the message lands in the new file.
            CompruebaRotado()

            ' message.Length counts characters. With a multi-byte encoding the file grows by more
            ' bytes than this count.
            mlngTamanioActual += message.Length

            MyBase.Write(message)

            AutoFlush()
        End Sub

        Public Overrides Sub Write(ByVal message As String, ByVal Category As String)
            ' The base class writes "Category: message" through Write(message), which checks the
            ' rotation and counts it once.
            MyBase.Write(message, Category)

            AutoFlush()
        End Sub

        Public Overrides Sub WriteLine(ByVal message As String)
            CompruebaRotado()

            mlngTamanioActual += message.Length

            MyBase.WriteLine(message)

            AutoFlush()
        End Sub

        Public Overrides Sub WriteLine(ByVal message As String, ByVal Category As String)
            ' Counted once, by WriteLine(message), which the base class calls.
            MyBase.WriteLine(message, Category)

            AutoFlush()
        End Sub

        ''' <summary>
        ''' Flushes after every write only when the fifth initializeData field was True.
        ''' </summary>
        Public Sub AutoFlush()
            If mbolAutoFlush Then
                Flush()
            End If
        End Sub

        ''' <summary>
        '''     Clase de liberación del Objeto.
        ''' </summary>
        ''' <param name="disposing">Booleano de indicación del Tipo de Disposed.</param>
        ''' <remarks>
        '''     Redefine la Clase de Liberación del <see cref="Listener">Listener</see>, y
        '''     elimina los recursos asignados que pueda tener abiertos.
        ''' </remarks>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)

            If disposing Then
                If Writer IsNot Nothing Then
                    Flush()
                    Close()
                End If
            End If
        End Sub

        ''' <summary>
        '''     Liberación forzada del Buffer de Salida.
        ''' </summary>
        ''' <remarks>
        '''     Garantiza la salida del buffer para garantizar que la escritura de la salida
        '''     ha sido efectuada antes de dedvolver el control al llamante del método. Así
        '''     se elinimn la posible necesidad de esperar para que un evento de escritura
        '''     ha tenido efecto antes de continuar con la ejecución del programa.
        ''' </remarks>
        Public Overrides Sub Flush()
            MyBase.Flush()
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Rutina de comprobación de la existencia de ficheros para el trazado y
        '''     su creación en el caso de que no lo estuvieran. La permite la resolución
        '''     de los patrones estableciendo la sustitución de los mismos por la cadena
        '''     de caracteres que resulta del formato de la fecha actual con el literal
        '''     establecido entre los carácteres de apertura y cierre, a no ser que los
        '''     carácteres de apertura y cierre sean consecutivos, el que se interpreta
        '''     la fecha de trabajo en la que aplicar la rotación de la ejecución actual
        '''     cuyo path de salida es el resuelto en la expresión pasada como parámetro.
        ''' </summary>
        ''' <param name="pathToReplace">
        '''     El nombre de file que desea resolverse para que el Trace continúe saliendo.
        ''' </param>
        ''' <returns>
        '''     La ruta absoluta del log sin patrones de fecha.
        ''' </returns>
        ''' <remarks>
        '''     La comprobación y la creación del fichero en caso de que no exista está
        '''     orientado a los programadores que hacen uso de ello para tratar de producir
        '''     el trazado de las distintas salidas.
        ''' </remarks>
        Public Shared Function ResolveOrCreateRollingFile(ByVal pathToReplace As String) As String
            ' Same logic as TratamientoFicheros.ResolveOrCreateRollingFile, but Public here
            ' instead of Friend.
            Dim strRuta As String = ReplacePattern(pathToReplace)
            Dim fi As New FileInfo(Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, strRuta))
            Dim di As New DirectoryInfo(fi.DirectoryName)

            If Not di.Exists Then
                di.Create()
            End If
            If Not fi.Exists Then
                fi.CreateText.Close()
            End If

            Return fi.FullName

        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     A partir de un parámetro de cadena de texto, le sustituye los patrones,
        '''     apertura y cierre de corchete, por la cadena de formato deseada para el
        '''     manejo de la fecha dada por <code>DateTime.Now</code>.
        ''' </summary>
        ''' <param name="data">
        '''     La ruta en la que buscar la sustitución del patrón por el formato de fecha
        '''     que contenga entre sus coresspondietes caracteres de agrupación de apertura
        '''     y cierre.
        ''' </param>
        ''' <returns>
        '''     La ruta con la sustitución del patrón por el formato de fecha indicado entre
        '''     los caracteres de apertura y cierre.
        ''' </returns>
        ''' <remarks>
        '''     Función Interna.
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Friend Shared Function ReplacePattern(ByVal data As String) As String
            ' Same logic as TratamientoFicheros.ReplacePattern: only the first pair of braces is
            ' read, and empty braces leave the text unchanged.
            Dim pattern As String = ""
            Dim startPos As Integer = data.IndexOf("{")
            Dim endPos As Integer = data.IndexOf("}")
            If startPos >= 0 AndAlso endPos > 0 Then
                pattern = data.Substring(startPos + 1, endPos - startPos - 1)
            End If

            If pattern.Length > 0 Then
                Return data.Replace("{" & pattern & "}", DateTime.Now.ToString(pattern))
            Else
                Return data
            End If
        End Function
#End Region

    End Class
End Namespace
