Imports System.Configuration
Imports System.IO
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Ayudas de las pruebas: hilo de interfaz, esperas, configuración del ensamblado de pruebas y
''' pseudo-terminales unidos por socat.
''' </summary>
Public Module Ayudas

    ''' <summary>
    ''' Ejecuta la prueba en un hilo STA propio, como el hilo de interfaz del programa.
    ''' </summary>
    Public Sub EnHiloUI(ByVal pAccion As Action)
        Dim objError As Exception = Nothing
        Dim objHilo As New Thread(Sub()
                                      Try
                                          pAccion()
                                      Catch ex As Exception
                                          objError = ex
                                      End Try
                                  End Sub)
        objHilo.SetApartmentState(ApartmentState.STA)
        objHilo.Start()
        If Not objHilo.Join(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("La prueba de interfaz no terminó")
        If objError IsNot Nothing Then Throw New Exception(objError.Message, objError)
    End Sub

    ''' <summary>
    ''' Espera, atendiendo los mensajes de la interfaz, a que se cumpla la condición.
    ''' </summary>
    Public Function Espera(ByVal pCondicion As Func(Of Boolean), Optional ByVal pintSegundos As Integer = 20) As Boolean
        Dim datFin As Date = Date.Now.AddSeconds(pintSegundos)
        While Date.Now < datFin
            Windows.Forms.Application.DoEvents()
            If pCondicion() Then Return True
            Thread.Sleep(50)
        End While
        Return pCondicion()
    End Function

    ''' <summary>
    ''' Cambia una clave de appSettings del fichero de configuración de las pruebas.
    ''' </summary>
    Public Sub Configura(ByVal pstrClave As String, ByVal pstrValor As String)
        Dim objConfig As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
        objConfig.AppSettings.Settings(pstrClave).Value = pstrValor
        objConfig.Save(ConfigurationSaveMode.Modified)
        ConfigurationManager.RefreshSection("appSettings")
    End Sub

    Public Function LeeConfiguracion(ByVal pstrClave As String) As String
        Return ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings(pstrClave).Value
    End Function

    ''' <summary>
    ''' Cuando se abra en este hilo (p. ej. con ShowDialog) un formulario cuyo tipo se llame así, ejecuta la acción sobre él.
    ''' </summary>
    Public Sub AlAbrirse(ByVal pstrTipo As String, ByVal pAccion As Action(Of Windows.Forms.Form))
        Dim objTemporizador As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler objTemporizador.Tick, Sub()
                                             Dim objForm = Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().FirstOrDefault(Function(x) x.GetType().Name = pstrTipo AndAlso x.Visible AndAlso Not x.InvokeRequired)
                                             If objForm IsNot Nothing Then
                                                 objTemporizador.Stop()
                                                 pAccion(objForm)
                                             End If
                                         End Sub
        objTemporizador.Start()
    End Sub

    Public Function CarpetaTemporal() As String
        Dim strCarpeta As String = Path.Combine(Path.GetTempPath(), "pruebas-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(strCarpeta)
        Return strCarpeta
    End Function

    Public ReadOnly Property CarpetaPruebas As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

End Module

''' <summary>
''' socat: un pseudo-terminal enlazado en pstrEnlace y, al otro lado, la orden indicada
''' (EXEC:...) o la entrada y salida de socat (STDIO), que la prueba lee y escribe.
''' </summary>
Public Class Socat
    Implements IDisposable

    Public ReadOnly Proceso As Process
    Public ReadOnly Enlace As String

    Public Sub New(ByVal pstrEnlace As String, Optional ByVal pstrOtroLado As String = "STDIO")
        Enlace = pstrEnlace
        Dim objInicio As New ProcessStartInfo("socat", """PTY,link=" & pstrEnlace & ",raw,echo=0"" """ & pstrOtroLado & """") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        File.Delete(pstrEnlace)
        Proceso = Process.Start(objInicio)
        If Not Espera(Function() File.Exists(pstrEnlace), 10) Then Throw New IOException("socat no creó " & pstrEnlace)
    End Sub

    ''' <summary>
    ''' Lee lo que llega al otro lado hasta el fin de línea (LF).
    ''' </summary>
    Public Function LeeLinea() As String
        Dim objTarea = Proceso.StandardOutput.ReadLineAsync()
        If Not objTarea.Wait(TimeSpan.FromSeconds(15)) Then Throw New TimeoutException("Nada llegó al pseudo-terminal")
        Return objTarea.Result
    End Function

    Public Sub Escribe(ByVal pstrTexto As String)
        Proceso.StandardInput.Write(pstrTexto)
        Proceso.StandardInput.Flush()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Proceso.HasExited Then Proceso.Kill()
        Proceso.WaitForExit(5000)
        ' Kill no deja a socat borrar su enlace
        File.Delete(Enlace)
    End Sub

End Class

''' <summary>
''' El SAI simulado (stubs/SAISimulado) en un pseudo-terminal "COM1" de una carpeta temporal, con su
''' propio fichero de registros.
''' </summary>
Public Class SAIEnPuerto
    Implements IDisposable

    Public ReadOnly Carpeta As String = CarpetaTemporal()
    Public ReadOnly Registros As String = Path.Combine(Carpeta, "registros.txt")
    Private ReadOnly mobjSocat As Socat

    Public Sub New()
        File.Copy(Path.Combine(CarpetaPruebas, "registros.txt"), Registros)
        mobjSocat = New Socat(Path.Combine(Carpeta, "COM1"), "EXEC:mono " & Path.Combine(CarpetaPruebas, "SAISimulado.exe") & " " & Registros)
    End Sub

    Public ReadOnly Property Puerto As String
        Get
            Return mobjSocat.Enlace
        End Get
    End Property

    ''' <summary>
    ''' Cambia el valor de un registro en el fichero que el SAI lee en cada petición.
    ''' </summary>
    Public Sub Registro(ByVal pintFuncion As Integer, ByVal pintRegistro As Integer, ByVal pintValor As Integer)
        File.AppendAllText(Registros, pintFuncion & " " & pintRegistro & " " & pintValor & Environment.NewLine)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjSocat.Dispose()
    End Sub

End Class
