Option Strict Off
Imports System.Configuration
Imports System.IO
Imports System.Threading

''' <summary>
''' Generador asícrono de logs de la aplicación. 
''' </summary>
''' <remarks>
''' La clase <Class>TrazaLog</Class> es un necesario para el registro de eventos ocurridos durante la ejecución de un proceso
''' o aplicación.
''' </remarks>
''' <example>
''' En el fichero de configuración de la aplicación o del ejecutable se deben configurar las claves para controlar
''' la ubicación del fichero de log y su tamaño, por ejemplo: 
''' <![CDATA[
''' <appsettings>
'''    <add key="log.nivel" value="0" /> 'Nivel de log ( A mayor valor aqui configurado, mayor será el nivel de información que quedará logada )
'''    <add key="log.longitudBackup" value="500000000" /> 'Si el fichero de log supera el tamaño indicado en bytes , se realizará una copia de seguridad del fichero.
'''    <add key="log.almacenamiento" value="15" /> 'Si la aplicación queda activa durante muchos tempo, se borrarán los ficheros de logs de más de X días
'''    <add key="log.path" value="E:\Logs" /> 'En esta ruta se alojará el fichero de logs que generará la aplicación.
'''    <add key="log.pathBackup" value="E:\Logs" /> 'En esta ruta se alojarán los ficheros cuando se supere la longitud del mismo.
''' </appsettings>
'''  ]]>
''' </example>
Public NotInheritable Class TrazaLog

#Region "Declaraciones de Niveles"

    ''' <summary>
    ''' Nivel de log desactivado.
    ''' </summary>
    Const NIVEL_DESACTIVADO As Integer = 0
    ''' <summary>
    ''' Levels are cumulative: a configured level N writes every call whose level is N or lower. For
    ''' example, 2 writes errors and warnings but not debug entries.
    ''' </summary>
    Const NIVEL_ERROR As Integer = 1
    Const NIVEL_WARNING As Integer = 2
    Const NIVEL_DEBUG As Integer = 3

#End Region

#Region "Declaraciones"
    ''' <summary>
    ''' Nivel de log
    ''' </summary>
    Private Shared mintNivel As Integer = NIVEL_DESACTIVADO

    ''' <summary>
    ''' Path donde se genera el fichero de log.
    ''' </summary>
    Private Shared mstrPath As String

    ''' <summary>
    ''' Nombre del fichero log.
    ''' </summary>
    Private Shared mstrNombreFichero As String

    ''' <summary>
    ''' Longitud en bytes que puede alcanzar el log.
    ''' </summary>
    Private Shared mlonLongitudBackup As Long

    ''' <summary>
    ''' Path de guardado del backup del log.
    ''' </summary>
    Private Shared mstrPathBackup As String

    ''' <summary>
    ''' When True, each entry is also written to the console before it is appended to the file.
    ''' </summary>
    Private Shared mbolConsola As Boolean
    ''' <summary>
    ''' Número de días que se respetana los logs.
    ''' </summary>
    Private Shared mintAlmacenamiento As Integer
    ''' <summary>
    ''' Bare file name without folder or extension. It is the prefix used to find rotated copies for
    ''' deletion.
    ''' </summary>
    Private Shared mstrNombreFicheroU As String
    Private Shared mobjThreadLogs As Thread
    ''' <summary>
    ''' True while Backup runs, so an entry that Backup itself writes does not start another one.
    ''' </summary>
    Private Shared mbolEnBackup As Boolean
#End Region

#Region "Constructores"

    ''' <summary>
    ''' All members are shared, so the class is never instantiated.
    ''' </summary>
    Private Sub New()

    End Sub

#End Region

#Region "Métodos publicos"

    ''' <summary>
    ''' Reads the log keys, prepares the folders and, if a retention period is set, starts the
    ''' cleanup thread. A missing numeric key converts to 0, which turns that feature off. Any
    ''' exception is swallowed and leaves the remaining fields as they were.
    ''' </summary>
    Public Shared Sub Inicializa(ByVal pstrNombreFichero As String)
        Try
            mintNivel = Convert.ToInt32(ConfigurationManager.AppSettings("log.nivel"))
            mlonLongitudBackup = Convert.ToInt64(ConfigurationManager.AppSettings("log.longitudBackup"))
            mintAlmacenamiento = Convert.ToInt32(ConfigurationManager.AppSettings("log.almacenamiento"))
            ' A Nothing name makes Trim throw, so initialization stops here silently and no file
            ' is ever written.
            mstrNombreFichero = pstrNombreFichero.Trim() + ".txt"
            mstrPath = ConfigurationManager.AppSettings("log.path")
            If (mstrPath Is Nothing) Then
                mstrPath = String.Empty
            Else
                mstrPath = mstrPath.Trim()
                If (Not mstrPath.Equals(String.Empty)) Then
                    If (Not Directory.Exists(mstrPath)) Then
                        Try
                            Directory.CreateDirectory(mstrPath)
                        Catch ex As ArgumentException
                            ' Only a malformed path falls back to the bare name. Other failures
                            ' (access, I/O) reach the outer catch and stop initialization.
                            mstrPath = String.Empty
                        End Try
                    End If
                End If
            End If
            ' With an empty path, Combine returns the bare name, so the file lands in the current
            ' working directory.
            mstrNombreFichero = Path.Combine(mstrPath, mstrNombreFichero)
            mstrNombreFicheroU = Path.GetFileNameWithoutExtension(mstrNombreFichero)
            mstrPathBackup = ConfigurationManager.AppSettings("log.pathBackup")
            If (mstrPathBackup Is Nothing) Then
                ' Backups go to the log folder when the key is missing or blank.
                mstrPathBackup = mstrPath
            Else
                mstrPathBackup = mstrPathBackup.Trim()
                If (mstrPathBackup.Equals(String.Empty)) Then
                    mstrPathBackup = mstrPath
                End If
            End If
            If (Not mstrPathBackup.Equals(String.Empty)) Then
                Try
                    If (Not Directory.Exists(mstrPathBackup)) Then
                        Directory.CreateDirectory(mstrPathBackup)
                    End If
                Catch ex As ArgumentException
                    mstrPathBackup = mstrPath
                End Try
            End If
            ' Each call starts another cleanup thread. It loops forever, so it is a background
            ' thread: the process can exit even if Finaliza does not stop it.
            If (mintAlmacenamiento > 0) Then
                mobjThreadLogs = New Thread(AddressOf BorradoLogs)
                mobjThreadLogs.IsBackground = True
                mobjThreadLogs.Start()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub Debug(ByVal pstrLog As String)
        If (mintNivel >= NIVEL_DEBUG) Then
            Log(pstrLog)
        End If
    End Sub

    Public Shared Sub Warning(ByVal pstrLog As String)
        If (mintNivel >= NIVEL_WARNING) Then
            Log(pstrLog)
        End If
    End Sub

    Public Shared Sub [Error](ByVal pstrLog As String)
        If (mintNivel >= NIVEL_ERROR) Then
            Log(pstrLog)
        End If
    End Sub

    ''' <summary>
    ''' Log de los errores de las excepciones. Mensaje y stacktrace.
    ''' </summary>
    ''' <param name="e">Excepción.</param>
    Public Shared Sub [Error](ByVal e As Exception)
        If (mintNivel >= NIVEL_ERROR) Then
            Log(e.ToString())
            If (Not e.InnerException Is Nothing) Then
                ' Each inner exception is written as an extra entry prefixed "Inner exception".
                [Error]("Inner exception", e.InnerException)
            End If
        End If
    End Sub

    Public Shared Sub [Error](ByVal pstrLog As String, ByVal e As Exception)
        If (mintNivel >= NIVEL_ERROR) Then
            Log(pstrLog + ": " + e.ToString())
        End If
    End Sub

    Public Shared Property Consola() As Boolean
        Get
            Return mbolConsola
        End Get
        Set(ByVal value As Boolean)
            mbolConsola = value
        End Set
    End Property

#End Region

    Public Shared ReadOnly Property NombreFichero() As String
        Get
            Return mstrNombreFichero
        End Get
    End Property

#Region "Métodos privados"
    ''' <summary>
    ''' Escribe el log de la traza que se pase por parámetro.
    ''' </summary>
    ''' <param name="pstrLog">Cadena a añadir al log.</param>
    Private Shared Sub Log(ByVal pstrLog As String)
        Try
            ' The console echo happens outside the lock and even if the file write fails.
            If (mbolConsola) Then
                Console.WriteLine(pstrLog)
            End If
            Dim largo As Long
            ' Locks on the file-name string so writers are serialized. Before Inicializa the name
            ' is Nothing, so SyncLock throws and the catch drops the entry.
            SyncLock mstrNombreFichero 'Para que solo acceda un thread a la vez
                Using fs As New FileStream(mstrNombreFichero, FileMode.Append)
                    ' ASCII encoding turns non-ASCII characters into '?'. The timestamp uses the
                    ' current culture's format, followed by milliseconds padded to three digits
                    ' (45 ms → "045").
                    Dim buffer As Byte() = System.Text.Encoding.ASCII.GetBytes((DateTime.Now.ToString() + ":" + (DateTime.Now.Millisecond.ToString("000")) + " " + pstrLog + Environment.NewLine))
                    fs.Write(buffer, 0, buffer.Length)
                    ' The length is read after writing, so the size check includes this entry.
                    largo = fs.Length
                End Using
                ' Rotation runs inside the lock, so nothing is appended mid-move. The next call
                ' recreates the file through FileMode.Append. A limit of 0 or less disables
                ' rotation.
                If (mlonLongitudBackup > 0 AndAlso mlonLongitudBackup < largo AndAlso Not mbolEnBackup) Then Backup()
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Realiza un backup del fichero en curso.
    ''' </summary>
    Private Shared Sub Backup()
        ' Moves the current log to the backup folder: "App.txt" becomes "App yyyy-MM-dd
        ' HH-mm-ss.txt". The space before the date is what the " *.txt" pattern in BorradoLogs
        ' matches. A second rotation within the same second adds "_1", "_2"... so both copies stay.
        Try
            mbolEnBackup = True
            If (Not mstrPathBackup.Equals(String.Empty)) Then
                Try
                    If (Not Directory.Exists(mstrPathBackup)) Then
                        Directory.CreateDirectory(mstrPathBackup)
                    End If
                Catch ex As ArgumentException
                    mstrPathBackup = mstrPath
                Finally
                End Try
            End If
            Dim nombreBase As String = Path.Combine(mstrPathBackup, Path.GetFileNameWithoutExtension(mstrNombreFichero) + DateTime.Now.ToString(" yyyy-MM-dd HH-mm-ss"))
            Dim nombreFichero As String = nombreBase + ".txt"
            Dim copia As Integer = 0
            While File.Exists(nombreFichero)
                copia += 1
                nombreFichero = nombreBase + "_" + copia.ToString() + ".txt"
            End While
            File.Move(mstrNombreFichero, nombreFichero)
        Catch ex As Exception
            ' Log is called while the lock is still held. SyncLock is reentrant on the same
            ' thread, so this does not block, and mbolEnBackup keeps it from rotating again.
            Log(ex.Message)
        Finally
            mbolEnBackup = False
        End Try

    End Sub


    ''' <summary>
    ''' Once every 24 hours, deletes rotated copies dated before midnight of the day that lies
    ''' mintAlmacenamiento days back.
    ''' </summary>
    Private Shared Sub BorradoLogs()
        Try
            While True
                If (mintAlmacenamiento > 0) Then
                    Dim dtlbusqueda As Date = DateTime.Now.Subtract(TimeSpan.FromDays(mintAlmacenamiento))
                    Dim strFichero As String
                    ' An empty backup folder makes GetFiles throw, which logs the error and ends
                    ' the thread.
                    For Each strFichero In Directory.GetFiles(mstrPathBackup, mstrNombreFicheroU + " *.txt")
                        ' Full paths are compared as strings. This orders by date because the
                        ' yyyy-MM-dd stamp sorts lexically. With 15 days of retention, a copy from
                        ' 16 days ago sorts before the cutoff and is deleted.
                        If (strFichero < Path.Combine(mstrPathBackup, mstrNombreFicheroU + dtlbusqueda.ToString(" yyyy-MM-dd 00-00-00") + ".txt")) Then
                            Log("Fichero Log borrado: " + strFichero)
                            File.Delete(strFichero)
                            Thread.Sleep(TimeSpan.FromSeconds(2))
                        End If
                    Next
                    Thread.Sleep(TimeSpan.FromHours(24))
                End If
            End While
        Catch tae As ThreadAbortException
            ' Cancels the abort so it does not propagate; the thread then ends normally.
            Thread.ResetAbort()
        Catch e As Exception
            Log("Borrado logs:" + e.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Interrupt wakes the thread from Sleep. BorradoLogs catches the resulting exception, logs it
    ''' and returns. The wait is capped at one second.
    ''' </summary>
    Public Shared Sub Finaliza()
        Try
            If Not mobjThreadLogs Is Nothing Then
                mobjThreadLogs.Interrupt()
                mobjThreadLogs.Join(TimeSpan.FromSeconds(1))
            End If
        Catch ex As ThreadAbortException
            Thread.ResetAbort()
        Catch ex As ThreadStateException
        Catch ex As ThreadInterruptedException

        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
