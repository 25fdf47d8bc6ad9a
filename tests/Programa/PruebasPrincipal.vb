Imports System.IO
Imports System.Reflection
Imports UPSDalritia

''' <summary>
''' frmPrincipal tal como lo arranca el programa, con el SAI simulado en un pseudo-terminal.
''' </summary>
Public Class PruebasPrincipal

    ''' <summary>
    ''' Each shutdown request adds one line to this file. Apagados counts the lines and gives 0
    ''' while the file does not exist, so tests compare the count before and after.
    ''' </summary>
    Private ReadOnly mstrApagados As String = Path.Combine(CarpetaPruebas, "shutdown.log")

    Private Function Apagados() As Integer
        Return If(File.Exists(mstrApagados), File.ReadAllLines(mstrApagados).Length, 0)
    End Function

    ''' <summary>
    ''' Veces que frmPrincipal_Load ha arrancado la aplicación, según su log (en ASCII).
    ''' </summary>
    Private Function Inicios() As Integer
        Dim strLog As String = Path.Combine(CarpetaPruebas, "Logs", "LogUPSDalritia.txt")
        ' Only lines ending in the start message count, so other entries in the shared log are
        ' ignored.
        Return If(File.Exists(strLog), File.ReadAllLines(strLog).Count(Function(l) l.EndsWith("Inicializa aplicaci?n")), 0)
    End Function

    ''' <summary>
    ''' Arranca frmPrincipal (Load: configuración, log y muestreo) contra el SAI y ejecuta la prueba;
    ''' al final para los hilos del formulario y deja la configuración como estaba.
    ''' </summary>
    Private Sub ConPrincipal(ByVal pAccion As Action(Of frmPrincipal, SAIEnPuerto), ParamArray pstrClaves() As String)
        ' The program's config file is read into memory first, so the Finally can put it back byte
        ' for byte whatever the test or its dialogs save.
        Dim strFicheroConfig As String = Configuration.ConfigurationManager.OpenExeConfiguration(Configuration.ConfigurationUserLevel.None).FilePath
        Dim arrConfig As Byte() = File.ReadAllBytes(strFicheroConfig)
        ' pstrClaves holds name/value pairs applied before the form loads, so it needs an even
        ' count. An odd count fails on the last pair.
        For i As Integer = 0 To pstrClaves.Length - 1 Step 2
            Configura(pstrClaves(i), pstrClaves(i + 1))
        Next
        Try
            Using objSAI As New SAIEnPuerto()
                ' The port is written after the pairs, so it always points at the simulated
                ' device.
                Configura("PuertoSerie", objSAI.Puerto)
                ' The form is created, shown and tested on the thread EnHiloUI provides, and the
                ' Finally disposes it there even when an assertion fails.
                EnHiloUI(Sub()
                             Dim objForm As New frmPrincipal
                             Try
                                 objForm.Show()
                                 pAccion(objForm, objSAI)
                             Finally
                                 ' The three worker threads are private fields read by reflection.
                                 ' A field still Nothing (thread not created) is skipped, and the
                                 ' rest are aborted so they stop polling and updating the form.
                                 For Each strHilo As String In {"trdMuestreo", "trdApagadoEnBateria", "trdApagadoBateriaBaja"}
                                     Dim objHilo = CType(GetType(frmPrincipal).GetField(strHilo, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objForm), Threading.Thread)
                                     If objHilo IsNot Nothing Then objHilo.Abort()
                                 Next
                                 objForm.NotifyIcon1.Visible = False
                                 objForm.Dispose()
                             End Try
                         End Sub)
            End Using
        Finally
            ' Restores the saved file and refreshes appSettings, so later reads get the restored
            ' values instead of cached ones.
            File.WriteAllBytes(strFicheroConfig, arrConfig)
            Configuration.ConfigurationManager.RefreshSection("appSettings")
        End Try
    End Sub

    <Fact>
    Public Sub Muestreo_MuestraLasMedidasDelSAIEscaladas()
        ConPrincipal(Sub(f, sai)
                         ' Las etiquetas solo se tocan desde el hilo del formulario
                         Dim bolDesdeOtroHilo As Boolean = False
                         ' Records whether any change to this label came from a thread other than
                         ' the form's. Once True, it stays True.
                         AddHandler f.lblBypassVoltPH_A.TextChanged, Sub() bolDesdeOtroHilo = bolDesdeOtroHilo OrElse f.InvokeRequired
                         ' Reaching OK means at least one poll has been shown. If it does not, the
                         ' communication status becomes the failure message.
                         Assert.True(Espera(Function() f.lbEstado.Text = "OK"), f.lblEstadoComunicación.Text)
                         ' The decimal separator follows the current culture, so the expected
                         ' texts are built with it.
                         Dim d As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                         Assert.Equal("230" & d & "1V", f.lblBypassVoltPH_A.Text)
                         Assert.Equal("229" & d & "9V", f.lblBypassVoltPH_B.Text)
                         Assert.Equal("50Hz", f.lblOutputFrequencyPh_A.Text)
                         Assert.Equal("35" & d & "5%", f.lblLoadPercentPh_A.Text)
                         Assert.Equal("271" & d & "2V", f.lblBatteryVoltPositive.Text)
                         Assert.Equal("100%", f.lblBatteryCapacity.Text)
                         Assert.EndsWith("Puerto Abierto Correctamente", f.lblEstadoComunicación.Text)
                         ' El fichero se vuelve a leer en cada pasada
                         sai.Registro(3, 1, 2200)
                         ' Function 3 register 1 set to 2200 must show 220V: the value is scaled
                         ' by a tenth, and a whole result is shown without a decimal part.
                         Assert.True(Espera(Function() f.lblBypassVoltPH_A.Text = "220V"))
                         Assert.False(bolDesdeOtroHilo)
                     End Sub)
    End Sub

    <Fact>
    Public Sub Muestreo_SinSAIElEstadoDeComunicacionLoDice()
        ConPrincipal(Sub(f, sai)
                         ' Points the port setting at a path that does not exist, then reruns the
                         ' private InicializaVariables so the form rereads its settings and fails
                         ' to open the port.
                         Configura("PuertoSerie", Path.Combine(sai.Carpeta, "NOEXISTE"))
                         f.GetType().GetMethod("InicializaVariables", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
                         Assert.True(Espera(Function() f.lblEstadoComunicación.Text = "Puerto Serie no abierto"), f.lblEstadoComunicación.Text)
                     End Sub)
    End Sub

    <Fact>
    Public Sub Estados_BypassNormalYSinCarga()
        ConPrincipal(Sub(f, sai)
                         Assert.True(Espera(Function() f.lbEstado.Text = "OK"))
                         ' Kept so the test can check that bypass swaps the background picture.
                         Dim objImagenNormal As Drawing.Image = f.picFondo.Image
                         ' Function 4 register 81 drives the state: 2 is bypass, 0 is off or no
                         ' load, and 1 is back to OK.
                         sai.Registro(4, 81, 2)
                         Assert.True(Espera(Function() f.lbEstado.Text = "El SAI está en bypass"))
                         Assert.NotSame(objImagenNormal, f.picFondo.Image)
                         sai.Registro(4, 81, 0)
                         Assert.True(Espera(Function() f.lbEstado.Text = "APAGADO O SIN CARGA"))
                         sai.Registro(4, 81, 1)
                         Assert.True(Espera(Function() f.lbEstado.Text = "OK"))
                     End Sub)
    End Sub

    <Fact>
    Public Sub FalloEntrada_AlarmaEnElLogYFinDeAlarmaSinApagar()
        ' The shutdown count is taken before the form starts. With ApagadoFalloEntrada False, it
        ' must not change.
        Dim intAntes As Integer = Apagados()
        ConPrincipal(Sub(f, sai)
                         Assert.True(Espera(Function() f.lbEstado.Text = "OK"))
                         ' Register 88 at 1 raises the input-failure alarm, and setting it back to
                         ' 0 ends the alarm.
                         sai.Registro(4, 88, 1)
                         Assert.True(Espera(Function() f.lbEstado.Text.StartsWith("ALARMA:Fallo en entrada de corriente")), f.lbEstado.Text)
                         ' The public flag bTempFalloEntrada must also turn True while the alarm
                         ' lasts.
                         Assert.True(Espera(Function() f.bTempFalloEntrada))
                         sai.Registro(4, 88, 0)
                         Assert.True(Espera(Function() f.lbEstado.Text.StartsWith("FIN ALARMA:Fallo en entrada de corriente")), f.lbEstado.Text)
                     End Sub, "ApagadoFalloEntrada", "False")
        ' The log is read after ConPrincipal returns and the form's threads are stopped. It must
        ' hold both the alarm and its end.
        Dim strLog As String = File.ReadAllText(Path.Combine(CarpetaPruebas, "Logs", "LogUPSDalritia.txt"))
        Assert.Contains("ALARMA:Fallo en entrada de corriente", strLog)
        Assert.Contains("FIN ALARMA:Fallo en entrada de corriente", strLog)
        Assert.Equal(intAntes, Apagados())
    End Sub

    <Fact>
    Public Sub FalloEntrada_ApagaTrasElTiempoConfigurado()
        Dim intAntes As Integer = Apagados()
        ConPrincipal(Sub(f, sai)
                         ' With automatic shutdown on and a delay of 2 configured, the status
                         ' shows the countdown, and a shutdown line must appear within the longer
                         ' wait of 15.
                         sai.Registro(4, 88, 1)
                         Assert.True(Espera(Function() f.lbEstado.Text.StartsWith("FALLO ENTRADA CORRIENTE: El sistema se apagará en:")), f.lbEstado.Text)
                         Assert.True(Espera(Function() Apagados() > intAntes, 15))
                     End Sub, "ApagadoFalloEntrada", "True", "TiempoApagadoFalloEntrada", "2")
        ' The last request ends with the shutdown switches -s -t 0 -f: shut down, no delay,
        ' forced.
        Assert.EndsWith("-s -t 0 -f", File.ReadAllLines(mstrApagados).Last())
    End Sub

    <Fact>
    Public Sub CancelarApagado_DesdeElMenuYLaBandejaNoApaga()
        Dim intAntes As Integer = Apagados()
        ConPrincipal(Sub(f, sai)
                         sai.Registro(4, 88, 1)
                         Assert.True(Espera(Function() f.lbEstado.Text.StartsWith("FALLO ENTRADA CORRIENTE: El sistema se apagará en:")), f.lbEstado.Text)
                         ' Cancel in the main menu stops the input-failure countdown.
                         f.CancelarApagadoToolStripMenuItem.PerformClick()
                         Assert.True(Espera(Function() f.lbEstado.Text = "FALLO ENTRADA CORRIENTE: Apagado automático cancelado"), f.lbEstado.Text)
                         ' Batería baja con su propia cuenta atrás, cancelada desde la bandeja
                         sai.Registro(4, 107, 1)
                         ' Register 107 at 1 starts the low-battery countdown, which has its own
                         ' timer and is cancelled here from the tray menu item.
                         Assert.True(Espera(Function() f.bTempBateriaBaja))
                         f.CancelarApagadoToolStripMenuItem1.PerformClick()
                         Assert.True(Espera(Function() f.lbEstado.Text = "BATERÍA BAJA: Apagado automático cancelado"), f.lbEstado.Text)
                         ' Waits 6, longer than both configured delays (4 and 3), so a countdown
                         ' that kept running would have written a shutdown line by now.
                         Espera(Function() False, 6)
                     End Sub, "ApagadoFalloEntrada", "True", "TiempoApagadoFalloEntrada", "4", "ApagadoBateriaBaja", "True", "TiempoApagadoBateriaBaja", "3")
        Assert.Equal(intAntes, Apagados())
    End Sub

    <Fact>
    Public Sub BateriaBaja_AlarmaYFinDeAlarma()
        ConPrincipal(Sub(f, sai)
                         Assert.True(Espera(Function() f.lbEstado.Text = "OK"))
                         ' Register 107 raises the low-battery alarm at 1 and clears it at 0. With
                         ' ApagadoBateriaBaja False, only the status texts change.
                         sai.Registro(4, 107, 1)
                         Assert.True(Espera(Function() f.lbEstado.Text = "ALARMA:La batería del SAI está baja"), f.lbEstado.Text)
                         sai.Registro(4, 107, 0)
                         Assert.True(Espera(Function() f.lbEstado.Text = "FIN ALARMA:La batería del SAI está baja"), f.lbEstado.Text)
                     End Sub, "ApagadoBateriaBaja", "False")
    End Sub

    <Theory>
    <InlineData("False", 0)>
    <InlineData("True", 1)>
    Public Sub FinAutonomia_ApagaSoloSiEstaConfigurado(ByVal pstrApagar As String, ByVal pintApagados As Integer)
        Dim intAntes As Integer = Apagados()
        ConPrincipal(Sub(f, sai)
                         Assert.True(Espera(Function() f.lbEstado.Text = "OK"))
                         ' Register 97 at 1 gives the end-of-autonomy warning.
                         sai.Registro(4, 97, 1)
                         Assert.True(Espera(Function() f.lbEstado.Text = "AVISO FIN DE AUTONOMÍA"), f.lbEstado.Text)
                         sai.Registro(4, 97, 0)
                         ' Waits 3 so a configured shutdown has time to be requested before the
                         ' form is stopped.
                         Espera(Function() False, 3)
                     End Sub, "ApagadoFinAutonomia", pstrApagar)
        ' When shutdown is off, there must be exactly 0 new lines. When it is on, there must be at
        ' least 1, and the range accepts up to 3.
        Assert.InRange(Apagados() - intAntes, pintApagados, pintApagados * 3)
    End Sub

    <Fact>
    Public Sub Configuracion_AceptarGuardaLoCambiadoYElPrincipalLoRecarga()
        ConPrincipal(Sub(f, sai)
                         ' The handler is registered before the menu click so it runs inside the
                         ' dialog once it opens. The asserts after the click then see what the
                         ' dialog saved.
                         AlAbrirse("frmConfiguracion", Sub(d)
                                                           Dim c = CType(d, frmConfiguracion)
                                                           ' The dialog starts from the stored settings:
                                                           ' sampling 1, end-of-autonomy shutdown off, and the
                                                           ' input-failure delay box disabled until its
                                                           ' checkbox is ticked.
                                                           Assert.Equal("1", c.txtTiempoMuestreo.Text)
                                                           Assert.Equal("MODBUS", c.cmbProtocolo.Text)
                                                           Assert.Equal("HAT1101S", c.cmbTipoSai.Text)
                                                           Assert.False(c.chkFinAutonomia.Checked)
                                                           Assert.False(c.txtTiempoDesdeFalloEntrada.Enabled)
                                                           c.txtTiempoMuestreo.Text = "7"
                                                           c.chkFinAutonomia.Checked = True
                                                           ' Ticking the input-failure box enables its delay
                                                           ' box, so 45 can be entered and saved.
                                                           c.chkFalloEntrada.Checked = True
                                                           c.txtTiempoDesdeFalloEntrada.Text = "45"
                                                           c.OK_Button.PerformClick()
                                                       End Sub)
                         f.ConfiguraciónToolStripMenuItem1.PerformClick()
                         ' OK must write the changed settings to the config file, and the main
                         ' form must reload them into its own fields.
                         Assert.Equal("7", LeeConfiguracion("TiempoMuestreo"))
                         Assert.Equal("45", LeeConfiguracion("TiempoApagadoFalloEntrada"))
                         Assert.Equal(7, f.intTiempoMuestreo)
                         Assert.True(f.bApagadoFinAutonomia)
                         Assert.True(f.bApagadoFalloEntrada)
                         Assert.Equal(45, f.intTiempoApagadoFalloEntrada)
                     End Sub)
    End Sub

    <Fact>
    Public Sub Configuracion_CancelarNoGuardaNada()
        ConPrincipal(Sub(f, sai)
                         ' The whole file text is compared, so Cancel must not write anything at
                         ' all.
                         Dim strFichero As String = Configuration.ConfigurationManager.OpenExeConfiguration(Configuration.ConfigurationUserLevel.None).FilePath
                         Dim strAntes As String = File.ReadAllText(strFichero)
                         AlAbrirse("frmConfiguracion", Sub(d)
                                                           Dim c = CType(d, frmConfiguracion)
                                                           c.txtTiempoMuestreo.Text = "9"
                                                           c.Cancel_Button.PerformClick()
                                                       End Sub)
                         f.ConfiguraciónToolStripMenuItem.PerformClick()
                         Assert.Equal(strAntes, File.ReadAllText(strFichero))
                         ' The main form keeps its earlier sampling interval.
                         Assert.Equal(1, f.intTiempoMuestreo)
                     End Sub)
    End Sub

    <Fact>
    Public Sub Configuracion_AceptarQueNoPuedeGuardarAvisaYNoDaPorAceptado()
        ConPrincipal(Sub(f, sai)
                         Dim objConfig = Configuration.ConfigurationManager.OpenExeConfiguration(Configuration.ConfigurationUserLevel.None)
                         ' The log.pathBackup setting is removed from the saved config so that
                         ' pressing OK cannot save.
                         objConfig.AppSettings.Settings.Remove("log.pathBackup")
                         objConfig.Save(Configuration.ConfigurationSaveMode.Modified)
                         Dim strAviso As String = Nothing
                         Dim bolAceptado As Boolean = True
                         AlAbrirse("frmConfiguracion", Sub(d)
                                                           Dim c = CType(d, frmConfiguracion)
                                                           c.txtTiempoMuestreo.Text = "7"
                                                           ' This nested handler records the warning box's
                                                           ' caption and closes it, so that OK can return.
                                                           AlAbrirse("MessageBoxForm", Sub(a)
                                                                                           strAviso = a.Text
                                                                                           a.Close()
                                                                                       End Sub)
                                                           c.OK_Button.PerformClick()
                                                           ' bAceptar is read right after the failed OK, and
                                                           ' Cancel then closes the dialog.
                                                           bolAceptado = c.bAceptar
                                                           c.Cancel_Button.PerformClick()
                                                       End Sub)
                         f.ConfiguraciónToolStripMenuItem.PerformClick()
                         Assert.Equal("Hectrónica", strAviso)
                         Assert.False(bolAceptado)
                         ' The sampling setting keeps its earlier value, 1.
                         Assert.Equal("1", LeeConfiguracion("TiempoMuestreo"))
                     End Sub)
    End Sub

    <Fact>
    Public Sub Configuracion_CajasDeTiempoFiltranTeclasYAvisanDeValoresNoValidos()
        EnHiloUI(Sub()
                     Using c As New frmConfiguracion
                         c.Show()
                         ' Calls the protected Control.OnKeyPress by reflection so the box's
                         ' KeyPress handlers run, then returns Handled. True means the key was
                         ' rejected.
                         Dim objTecla = Function(t As Windows.Forms.TextBox, k As Char)
                                            Dim e As New Windows.Forms.KeyPressEventArgs(k)
                                            GetType(Windows.Forms.Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(t, {e})
                                            Return e.Handled
                                        End Function
                         For Each t In {c.txtTiempoMuestreo, c.txtTiempoDesdeFalloEntrada, c.txtTiempoDesdeBatBaja}
                             ' In every time box, a letter is rejected while a digit and backspace
                             ' (ChrW(8)) pass.
                             Assert.True(objTecla(t, "a"c))
                             Assert.False(objTecla(t, "5"c))
                             Assert.False(objTecla(t, ChrW(8)))
                         Next
                         ' The two checkboxes enable their delay boxes, so those boxes are
                         ' validated too.
                         c.chkFalloEntrada.Checked = True
                         c.chkBateriaBaja.Checked = True
                         c.txtTiempoMuestreo.Text = ""
                         c.txtTiempoDesdeFalloEntrada.Text = "0"
                         c.txtTiempoDesdeBatBaja.Text = "30"
                         ' ValidateChildren runs the Validating handlers, which set messages in
                         ' ErrorProvider1. Empty asks for a value, 0 asks for more than zero, and
                         ' 30 leaves no error.
                         c.ValidateChildren()
                         Assert.Equal("Introduzca el valor", c.ErrorProvider1.GetError(c.txtTiempoMuestreo))
                         Assert.Equal("Introduzca un valor mayor que cero", c.ErrorProvider1.GetError(c.txtTiempoDesdeFalloEntrada))
                         Assert.Equal("", c.ErrorProvider1.GetError(c.txtTiempoDesdeBatBaja))
                     End Using
                 End Sub)
    End Sub

    <Fact>
    Public Sub Configuracion_IniciarConWindowsEscribeYBorraLaClaveRun()
        EnHiloUI(Sub()
                     Using c As New frmConfiguracion
                         c.Show()
                         ' Reads the current user's Run key value for the program. Nothing means
                         ' the value is absent.
                         Dim leer = Function() Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run").GetValue("UPSDalritia")
                         ' Ticking writes the value at once, and unticking deletes it, without
                         ' pressing OK.
                         c.chkInicioAplicacion.Checked = True
                         Assert.NotEmpty(CStr(leer()))
                         c.chkInicioAplicacion.Checked = False
                         Assert.Null(leer())
                     End Using
                 End Sub)
    End Sub

    <Fact>
    Public Sub AcercaDe_SeAbreModalYSeCierra()
        ConPrincipal(Sub(f, sai)
                         Dim bolModal As Boolean
                         AlAbrirse("frmAcercade", Sub(d)
                                                      ' Records whether the about box was shown modally,
                                                      ' then closes it with OK.
                                                      bolModal = d.Modal
                                                      CType(d, frmAcercade).OK_Button.PerformClick()
                                                  End Sub)
                         f.AcerdaDeToolStripMenuItem.PerformClick()
                         Assert.True(bolModal)
                         ' The second menu entry opens the same box. After OK, no instance of it
                         ' may remain open.
                         AlAbrirse("frmAcercade", Sub(d) CType(d, frmAcercade).OK_Button.PerformClick())
                         f.AcercadeStripMenuItem.PerformClick()
                         Assert.Empty(Windows.Forms.Application.OpenForms.OfType(Of frmAcercade)())
                     End Sub)
    End Sub

    <Fact>
    Public Sub Bandeja_MinimizarOcultaYMostrarDevuelveLaVentana()
        ' The start count is taken from the log before the form loads. Showing the window again
        ' must add only the single start of this load.
        Dim intAntes As Integer = Inicios()
        ConPrincipal(Sub(f, sai)
                         ' Minimize hides the window and leaves only the tray icon visible.
                         f.MinimizarToolStripMenuItem.PerformClick()
                         Assert.False(f.Visible)
                         Assert.True(f.NotifyIcon1.Visible)
                         f.MostrarToolStripMenuItem.PerformClick()
                         Assert.True(f.Visible)
                         ' Mono vuelve a lanzar Load al recrear la ventana: no debe haber otro muestreo
                         Assert.Equal(intAntes + 1, Inicios())
                         ' Al cerrar la sesión de Windows la ventana se cierra de verdad (Closing y
                         ' FormClosing, como los lanza el formulario)
                         Dim objCierre As New Windows.Forms.FormClosingEventArgs(Windows.Forms.CloseReason.WindowsShutDown, False)
                         ' Cancel starts False. Both handlers run with WindowsShutDown as the
                         ' reason and must leave it False so the session can end.
                         For Each strEvento As String In {"OnClosing", "OnFormClosing"}
                             GetType(Windows.Forms.Form).GetMethod(strEvento, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {objCierre})
                         Next
                         Assert.False(objCierre.Cancel)
                     End Sub)
    End Sub

    <Fact>
    Public Sub Salir_ContestandoNoSigueEnMarcha()
        ConPrincipal(Sub(f, sai)
                         Dim strPregunta As String = Nothing
                         AlAbrirse("MessageBoxForm", Sub(d)
                                                         strPregunta = d.Text
                                                         ' Calls the message box's private NoClick handler to
                                                         ' answer No, as a click on that button would.
                                                         d.GetType().GetMethod("NoClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(d, {d, EventArgs.Empty})
                                                     End Sub)
                         f.SalirToolStripMenuItem1.PerformClick()
                         Assert.Equal("Hectrónica", strPregunta)
                         ' Answering No must leave the form running and not disposed.
                         Assert.False(f.IsDisposed)
                     End Sub)
    End Sub

End Class
