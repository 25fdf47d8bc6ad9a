Imports System.IO
Imports Welvetro.Comun.Utiles
Imports Welvetro.Comun.Utiles.IO
Imports Welvetro.Comun.Utiles.Log

''' <summary>
''' Ficheros y su rotado, el listener con rotado de la configuración, la traza por niveles y el log
''' simple.
''' </summary>
Public Class PruebasLog

    <Fact>
    Public Sub FicherosYRotadoPorNumero()
        Dim strFichero As String = Path.Combine(CarpetaTemporal(), "a.log")
        ' A missing file gives Nothing from CargaFichero and False from SuperaTamanio.
        Assert.Null(TratamientoFicheros.CargaFichero(strFichero))
        Assert.False(TratamientoFicheros.SuperaTamanio(strFichero, 1))
        ' Each pass writes new content and then rotates, keeping at most two copies. After three
        ' passes, .1 holds "tres" and .2 holds "dos", while "uno" is dropped instead of becoming
        ' .3.
        For Each strTexto As String In {"uno", "dos", "tres"}
            File.WriteAllText(strFichero, strTexto)
            TratamientoFicheros.RotaFichero(strFichero, TratamientoFicheros.ModoRotado.PorTamanioyNumero, New TratamientoFicheros.DatosRotado(Date.Now, 2))
        Next
        Assert.Equal("tres", File.ReadAllText(strFichero & ".1"))
        Assert.Equal("dos", File.ReadAllText(strFichero & ".2"))
        Assert.False(File.Exists(strFichero & ".3"))
        ' After the last rotation, the main log reports a size of 0.
        Assert.Equal(0, TratamientoFicheros.TamanioFichero(strFichero))
        File.WriteAllText(strFichero, "abc")
        ' Reaching the limit exactly counts as exceeding it: three bytes against a limit of 3.
        Assert.True(TratamientoFicheros.SuperaTamanio(strFichero, 3))
        ' The returned FileStream belongs to the caller, and the Using disposes it.
        Using objFichero As FileStream = TratamientoFicheros.CargaFichero(strFichero)
            Assert.Equal(3, objFichero.Length)
        End Using
        ' Daily rotation names the copy after the date in DatosRotado, in year, month, day digits,
        ' even with a copy count of 0.
        TratamientoFicheros.RotaFichero(strFichero, TratamientoFicheros.ModoRotado.PorDia, New TratamientoFicheros.DatosRotado(New Date(2026, 1, 2), 0))
        Assert.Equal("abc", File.ReadAllText(strFichero & ".20260102"))
        ' Relative paths resolve against CarpetaPruebas, and forward slashes are accepted as
        ' separators.
        Assert.Equal(Path.Combine(CarpetaPruebas, "x", "y.log"), TratamientoFicheros.CalculaRutaAbsoluta("x/y.log"))
    End Sub

    <Fact>
    Public Sub ListenerDeLaConfiguracionRotaPorTamanioContandoCadaMensajeUnaVez()
        ' A Traza named PruebasTraza writes through the listener set up for it, and thirty lines
        ' of 80 characters pass its size limit. The checks expect exactly one first copy and no
        ' third copy.
        Dim objTraza As New Traza("PruebasTraza")
        For i As Integer = 1 To 30
            objTraza.Error(New String("x"c, 80), "Cat")
        Next
        Dim strCarpeta As String = CarpetaPruebas
        Dim arrCopias As String() = Directory.GetFiles(strCarpeta, "traza.log*.1")
        Assert.Single(arrCopias)
        ' Cada línea de ~110 caracteres cuenta una sola vez: la copia llega al tope de 1000
        Assert.InRange(New FileInfo(arrCopias(0)).Length, 1000, 1300)
        Assert.Empty(Directory.GetFiles(strCarpeta, "traza.log*.3"))
    End Sub

    <Fact>
    Public Sub TrazaFiltraPorElNivelDelSwitch()
        ' A StringWriter listener captures everything written through Trace. It is removed in
        ' Finally because Trace.Listeners is shared by the whole process.
        Dim objEscritor As New StringWriter
        Dim objListener As New TextWriterTraceListener(objEscritor)
        Trace.Listeners.Add(objListener)
        Try
            Dim objTraza As New Traza("PruebasTraza")
            ' At the initial Warning level, Error and Warning are written and Info is filtered
            ' out. Raising NivelLog to Verbose then lets Verbose through.
            Assert.Equal(TraceLevel.Warning, objTraza.NivelLog)
            objTraza.Error("fallo", "BD")
            objTraza.Warning("aviso")
            objTraza.Info("informacion")
            objTraza.NivelLog = TraceLevel.Verbose
            objTraza.Verbose("detalle")
            Dim strSalida As String = objEscritor.ToString()
            ' The category follows the level name with no space, and the message follows "- ".
            Assert.Contains("ErrorBD: ", strSalida)
            Assert.Contains("- fallo", strSalida)
            Assert.Contains("Warning: ", strSalida)
            Assert.DoesNotContain("informacion", strSalida)
            Assert.Contains("- detalle", strSalida)
        Finally
            Trace.Listeners.Remove(objListener)
        End Try
    End Sub

    ''' <summary>
    ''' Listener que tarda 11 s en escribir la línea "lento".
    ''' </summary>
    Private Class ListenerLento
        Inherits TraceListener
        ''' <summary>
        ''' Signalled when the slow write begins, so the test can make its second write while the
        ''' first is still inside WriteLine.
        ''' </summary>
        Public ReadOnly Entrado As New Threading.ManualResetEventSlim
        Public Overrides Sub Write(ByVal message As String)
        End Sub
        Public Overrides Sub WriteLine(ByVal message As String)
            If message.EndsWith("- lento") Then
                Entrado.Set()
                ' Sleeps 11 seconds, keeping the first write busy while the second write is
                ' attempted.
                Threading.Thread.Sleep(11000)
            End If
        End Sub
    End Class

    <Fact>
    Public Sub Traza_QuienNoConsigueElBloqueoEn10SegundosNoFalla()
        Dim objLento As New ListenerLento
        Trace.Listeners.Add(objLento)
        Try
            ' The first write runs on another task so this thread can attempt the second write in
            ' the meantime.
            Dim objPrimero = Threading.Tasks.Task.Run(Sub() Call New Traza("PruebasTraza").Escribe("lento", TraceLevel.Error))
            Assert.True(objLento.Entrado.Wait(5000))
            ' This write must return without raising while the first is still sleeping in the
            ' listener.
            Call New Traza("PruebasTraza").Escribe("segundo", TraceLevel.Error)
            ' The first task has 15 seconds to finish, which covers the 11-second sleep.
            Assert.True(objPrimero.Wait(15000))
        Finally
            Trace.Listeners.Remove(objLento)
        End Try
    End Sub

    <Fact>
    Public Sub LogSimpleConNivelRotadoYRetencion()
        Dim strCarpeta As String = CarpetaTemporal()
        Dim strCopias As String = Path.Combine(strCarpeta, "copias")
        Directory.CreateDirectory(strCopias)
        ' Copias de hace 20 días y de ayer: con 15 días de retención solo se borra la antigua
        Dim strAntigua As String = Path.Combine(strCopias, "Prueba " & Date.Now.AddDays(-20).ToString("yyyy-MM-dd HH-mm-ss") & ".txt")
        Dim strAyer As String = Path.Combine(strCopias, "Prueba " & Date.Now.AddDays(-1).ToString("yyyy-MM-dd HH-mm-ss") & ".txt")
        File.WriteAllText(strAntigua, "")
        File.WriteAllText(strAyer, "")
        ' TrazaLog lee ConfigurationManager.AppSettings: un dominio propio con su fichero de configuración
        Dim strConfig As String = Path.Combine(strCarpeta, "log.config")
        ' The settings give the main folder, the backup folder, the level, the backup length and
        ' the retention, all read inside the new domain.
        File.WriteAllText(strConfig, "<configuration><appSettings><add key=""log.path"" value=""" & strCarpeta & """/><add key=""log.pathBackup"" value=""" & strCopias &
                          """/><add key=""log.nivel"" value=""2""/><add key=""log.longitudBackup"" value=""300""/><add key=""log.almacenamiento"" value=""15""/></appSettings></configuration>")
        ' ApplicationBase points at the test folder so the new domain can load this assembly for
        ' the callback.
        Dim objDominio As AppDomain = AppDomain.CreateDomain("log", Nothing, New AppDomainSetup With {.ApplicationBase = CarpetaPruebas, .ConfigurationFile = strConfig})
        Try
            ' SetData carries the folder across the domain boundary, since the Shared callback
            ' takes no arguments.
            objDominio.SetData("carpeta", strCarpeta)
            objDominio.DoCallBack(AddressOf LogSimpleEnSuDominio)
        Finally
            ' Unloading in Finally releases the domain even when the callback fails.
            AppDomain.Unload(objDominio)
        End Try
    End Sub

    ''' <summary>
    ''' Runs inside the separate domain, so TrazaLog reads the configuration file written above.
    ''' </summary>
    Private Shared Sub LogSimpleEnSuDominio()
        Dim strCarpeta As String = CStr(AppDomain.CurrentDomain.GetData("carpeta"))
        Dim strCopias As String = Path.Combine(strCarpeta, "copias")
        ' Min and Max by name pick the older and the newer copy, because the names differ only in
        ' a timestamp that sorts as text in date order.
        Dim strAntigua As String = Directory.GetFiles(strCopias).Min()
        Dim strAyer As String = Directory.GetFiles(strCopias).Max()
        Try
            TrazaLog.Inicializa("Prueba")
            ' The removal of the old copy is awaited with Espera rather than checked at once. The
            ' copy from yesterday must survive.
            Assert.True(Espera(Function() Not File.Exists(strAntigua), 10))
            Assert.True(File.Exists(strAyer))
            ' Debug is below the configured level and is not written. The error entry includes the
            ' inner exception's type and message.
            TrazaLog.Debug("no se escribe")
            TrazaLog.Warning("aviso")
            TrazaLog.Error(New InvalidOperationException("externa", New IOException("interna")))
            ' Reads the copies in name order and then the current file, so every line is found
            ' wherever rotation left it.
            Dim leerTodo = Function() String.Concat(Directory.GetFiles(strCopias, "Prueba *.txt").OrderBy(Function(f) f).Select(Function(f) File.ReadAllText(f))) &
                                      If(File.Exists(Path.Combine(strCarpeta, "Prueba.txt")), File.ReadAllText(Path.Combine(strCarpeta, "Prueba.txt")), "")
            Dim strLog As String = leerTodo()
            Assert.DoesNotContain("no se escribe", strLog)
            Assert.Contains(" aviso", strLog)
            Assert.Contains("Inner exception: System.IO.IOException: interna", strLog)
            ' Muchas líneas seguidas: varias rotaciones en el mismo segundo guardan todas las copias
            For i As Integer = 1 To 12
                TrazaLog.Warning("linea " & i & New String("-"c, 40))
            Next
            Dim strTodo As String = leerTodo()
            For i As Integer = 1 To 12
                Assert.Contains("linea " & i & "-", strTodo)
            Next
        Finally
            ' Finaliza runs in Finally so the log is closed before the domain is unloaded.
            TrazaLog.Finaliza()
        End Try
    End Sub

End Class
