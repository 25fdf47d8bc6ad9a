' A tray monitor that polls a UPS over a serial Modbus ASCII link on a background thread, shows
' its measurements and state on the form, raises balloon alerts and can shut Windows down on input
' failure, low battery or end of autonomy. Load reads the settings through InicializaVariables and
' then starts Muestreo, which on each pass reads two register blocks into mMedidas and mEstado and
' hands all control updates to the UI thread with Invoke. The bTemp flags turn repeated readings
' into one-off start and end alarm actions. Shutdown countdowns run on their own threads, which
' the cancel menus and the end of an alarm abort. Closing only hides the form to the tray, and End
' in the Salir handlers exits.
Imports System.IO.Ports
Imports System.Configuration
Imports System.ComponentModel
Imports Welvetro.Comun.Utiles

Public Class frmPrincipal


    Public bEnBateria As Boolean = False
    Public bBateriaBaja As Boolean = False
    ''' <summary>
    ''' Overwritten by the sampling thread on each successful read and then read inside the Invoke
    ''' delegate on the UI thread.
    ''' </summary>
    Public mMedidas As New CMedidas
    Public mEstado As New CEstado
    ''' <summary>
    ''' Loaded by InicializaVariables; the time values are in seconds and are multiplied by 1000
    ''' wherever they feed Thread.Sleep.
    ''' </summary>
    Public strPuertoSerie As String
    Public intTiempoMuestreo As Integer
    Public bApagadoFalloEntrada As Boolean
    Public intTiempoApagadoFalloEntrada As Integer
    Public bApagadoBateriaBaja As Boolean
    Public intTiempoApagadoBateriaBaja As Integer
    Public bApagadoFinAutonomia As Boolean

    ''' <summary>
    ''' Remember whether an alarm was active on the previous pass, so the entry actions run once
    ''' when it appears and the end message runs once when it clears.
    ''' </summary>
    Public bTempBateriaBaja As Boolean = False
    Public bTempFinAutonomia As Boolean = False
    Public bTempFalloEntrada As Boolean = False
    ''' <summary>
    ''' Remaining seconds shown for the input-failure shutdown, an estimate lowered once per pass;
    ''' the real delay comes from the countdown thread's Sleep.
    ''' </summary>
    Public intContador As Integer
    Public intContadorBateriaBaja As Integer
    ''' <summary>
    ''' Besides holding the sampling thread, a non-Nothing value tells Load that start-up has
    ''' already run.
    ''' </summary>
    Private trdMuestreo As Threading.Thread
    Private trdApagadoBateriaBaja As Threading.Thread
    Private trdApagadoEnBateria As Threading.Thread
    ''' <summary>
    ''' Shared by both countdowns: set by the cancel menus and reset to False whenever either
    ''' countdown thread starts.
    ''' </summary>
    Public bApagadoCancelado As Boolean = False

    Private Sub frmPrincipal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Mono raises Load again each time ShowInTaskbar recreates the window: start only once.
        If (trdMuestreo IsNot Nothing) Then Exit Sub
        ' Must run before the thread starts, because the first pass already uses strPuertoSerie
        ' and intTiempoMuestreo.
        InicializaVariables()
        Welvetro.Comun.Utiles.TrazaLog.Inicializa("LogUPSDalritia")
        TrazaLog.Debug("Inicializa aplicación")

        trdMuestreo = New Threading.Thread(AddressOf Muestreo)
        ' A background thread does not keep the process alive after End.
        trdMuestreo.IsBackground = True
        trdMuestreo.Start()


    End Sub
    ''' <summary>
    ''' Countdown thread body: sleeps the configured time, then runs shutdown.exe with -s -t 0 -f,
    ''' which powers off at once and forces applications closed. For example, 60 gives a 60000 ms
    ''' sleep. Aborting the thread during the sleep is the only thing that prevents the shutdown.
    ''' </summary>
    Private Sub ApagadoBateriaBaja()
        ' Clears an earlier cancel so the label shows the new countdown, not the "cancelado" text.
        bApagadoCancelado = False
        TrazaLog.Debug("Thread ApagadoBateriaBaja  en " & (intTiempoApagadoBateriaBaja * 1000))
        System.Threading.Thread.Sleep(intTiempoApagadoBateriaBaja * 1000)
        System.Diagnostics.Process.Start("shutdown.exe", " -s -t 0 -f")
    End Sub
    ''' <summary>
    ''' Same as ApagadoBateriaBaja, timed by the input-failure setting.
    ''' </summary>
    Private Sub ApagadoEnBateria()
        bApagadoCancelado = False
        TrazaLog.Debug("Thread ApagadoEnBateria  en " & (intTiempoApagadoFalloEntrada * 1000))
        System.Threading.Thread.Sleep(intTiempoApagadoFalloEntrada * 1000)
        System.Diagnostics.Process.Start("shutdown.exe", " -s -t 0 -f")
    End Sub
    ''' <summary>
    ''' Endless sampling loop. Each pass opens the port, reads two blocks, updates the screen
    ''' on the form's thread (Invoke), closes the port and sleeps intTiempoMuestreo seconds. An
    ''' exception skips the Sleep, so the next attempt follows at once.
    ''' </summary>
    Private Sub Muestreo()
        ' One instance is reused for the whole run; the port is opened and closed again on every
        ' pass.
        Dim m As New modbusASCII
        ' Filled by each SendFc3 call; both reads reuse it, so each block is handed to Actualiza
        ' before the next read.
        Dim res() As UInteger = {}

        While True
            Try
                ' A failed Open is only logged; the reads below are still attempted and report
                ' their own status.
                If (m.Open(strPuertoSerie, 9600, 8, Parity.None, StopBits.One) = False) Then
                    TrazaLog.Debug(m.modbusStatus)
                End If

                ' Invoke waits until the UI thread has run the delegate; controls must only be
                ' touched from that thread.
                Me.Invoke(Sub() lblEstadoComunicación.Text = m.modbusStatus)

                'Envio la primera trama para medidas instantáneas
                Dim strMsgError As String = ""
                ' The first block feeds CMedidas. On failure the labels keep the values from the
                ' last good pass.
                If (m.SendFc3(1, 3, 1, 80, res, strMsgError) = False) Then
                    TrazaLog.Debug(m.modbusStatus)
                    Me.Invoke(Sub() lblEstadoComunicación.Text = m.modbusStatus)
                Else
                    mMedidas.Actualiza(res)
                    Me.Invoke(Sub()

                        ' Raw registers are scaled before display: volts, load and capacity in
                        ' tenths, frequency in hundredths. A raw 2305 shows as 230.5V and a raw
                        ' 5000 shows as 50Hz.
                        lblBypassVoltPH_A.Text = (mMedidas.BypassVoltPh_A * 0.1).ToString & "V"
                        lblBypassVoltPH_B.Text = (mMedidas.BypassVoltPh_B * 0.1).ToString & "V"
                        lblBypassVoltPH_C.Text = (mMedidas.BypassVoltPh_C * 0.1).ToString & "V"

                        lblLoadPercentPh_A.Text = (mMedidas.LoadPercentPh_A * 0.1).ToString & "%"

                        lblOutputFrequencyPh_A.Text = (mMedidas.OutputFrecuencyPh_A * 0.01).ToString & "Hz"
                        lblOutputVoltPh_A.Text = (mMedidas.OutputVoltPh_A * 0.1).ToString & "V"

                        lblBatteryVoltPositive.Text = (mMedidas.BatteryVoltPositive * 0.1).ToString & "V"
                        lblBatteryCapacity.Text = (mMedidas.BatteryCapacity * 0.1).ToString & "%"


                              End Sub)
                End If


                'Envio la segunda trama para estado de carga / sin carga
                strMsgError = ""
                ' The second block feeds CEstado, which drives every alarm and shutdown decision
                ' below.
                If (m.SendFc3(1, 4, 81, 80, res, strMsgError) = False) Then
                    TrazaLog.Debug(m.modbusStatus)
                    Me.Invoke(Sub() lblEstadoComunicación.Text = m.modbusStatus)
                Else
                    mEstado.Actualiza(res)
                    Me.Invoke(Sub()

                        'Compruebo si hay suministro
                        If (mEstado.LoadOnSource = 2) Then
                            Me.picFondo.Image = My.Resources.FondoBypass
                            lbEstado.Text = "El SAI está en bypass"
                            NotifyIcon1.ShowBalloonTip(2000, "Sistema de monitorización Hectrónica", "El SAI está en bypass", ToolTipIcon.Warning)
                            TrazaLog.Debug("El SAI está en bypass")

                        ElseIf (mEstado.LoadOnSource = 1) Then
                            ' While an input-failure alarm is active the normal image is not
                            ' restored, so the battery image set below stays in place.
                            If (bTempFalloEntrada = False) Then
                                Me.picFondo.Image = My.Resources.FondoNormal
                                lbEstado.Text = "OK"
                            End If
                        ElseIf (mEstado.LoadOnSource = 0) Then
                            Me.picFondo.Image = My.Resources.FondoSinCarga
                            lbEstado.Text = "APAGADO O SIN CARGA"
                        End If

                        'Compruebo si hay fallo de entrada
                        If (mEstado.InputFail = 1) Then
                            ' The first pass in failure, when the flag is still False from the
                            ' previous pass: alert, and start the countdown if it is enabled.
                            If (bTempFalloEntrada = False) Then
                                Me.picFondo.Image = My.Resources.FondoBateria
                                lbEstado.Text = "ALARMA:Fallo en entrada de corriente, el saí está en batería"
                                NotifyIcon1.ShowBalloonTip(2000, "Sistema de monitorización Hectrónica", "ALARMA:Fallo en entrada de corriente, el saí está en batería", ToolTipIcon.Warning)
                                TrazaLog.Debug("ALARMA:Fallo en entrada de corriente, el saí está en batería")
                                'Compruebo si el usuario ha decidido que realice un apagado por fallo de entrada
                                If (bApagadoFalloEntrada = True) Then
                                    NotifyIcon1.ShowBalloonTip(2000, "Sistema de monitorización Hectrónica", "FALLO ENTRADA CORRIENTE: El sistema se apagará en: " & intTiempoApagadoFalloEntrada.ToString, ToolTipIcon.Warning)
                                    lbEstado.Text = "FALLO ENTRADA CORRIENTE: El sistema se apagará en: " & intTiempoApagadoFalloEntrada.ToString
                                    TrazaLog.Debug("FALLO ENTRADA CORRIENTE: El sistema se apagará en: " & intTiempoApagadoFalloEntrada.ToString)
                                    trdApagadoEnBateria = New Threading.Thread(AddressOf ApagadoEnBateria)
                                    trdApagadoEnBateria.IsBackground = True
                                    trdApagadoEnBateria.Start()
                                    ' The low-battery countdown keeps its own counter,
                                    ' intContadorBateriaBaja.
                                    intContador = intTiempoApagadoFalloEntrada
                                End If
                            End If
                            ' Runs on every pass in failure, the first included. With a 60 s
                            ' shutdown and a 5 s sample time the label shows 60, 53, 46 and so on,
                            ' since each pass subtracts 5 + 2, and it stops at 0.
                            If (bApagadoFalloEntrada = True) Then
                                If (bApagadoCancelado = True) Then
                                    lbEstado.Text = "FALLO ENTRADA CORRIENTE: Apagado automático cancelado"
                                Else
                                    lbEstado.Text = "FALLO ENTRADA CORRIENTE: El sistema se apagará en: " & intContador.ToString
                                    intContador -= intTiempoMuestreo + 2 'Se le suma al contador la duración de la llamada al modbus para compensar tiempos - 1 segundo de prescisión
                                    If (intContador < 0) Then
                                        intContador = 0
                                    End If
                                End If

                            End If

                            bTempFalloEntrada = True


                        Else
                            ' Falling edge: input has returned, so the pending shutdown thread is
                            ' aborted and the end-of-alarm message is shown once.
                            If (bTempFalloEntrada = True) Then
                                If (trdApagadoEnBateria IsNot Nothing) Then
                                    trdApagadoEnBateria.Abort()
                                End If
                                bTempFalloEntrada = False
                                NotifyIcon1.ShowBalloonTip(2000, "Sistema de monitorización Hectrónica", "FIN ALARMA:Fallo en entrada de corriente, el saí está en batería", ToolTipIcon.Info)
                                lbEstado.Text = "FIN ALARMA:Fallo en entrada de corriente, el saí está en batería"
                                TrazaLog.Debug("FIN ALARMA:Fallo en entrada de corriente, el saí está en batería")
                            End If

                        End If


                        'Compruebo si la tensión de la batería es baja
                        If (mEstado.BatteryVoltLow = 1) Then
                            If (bTempBateriaBaja = False) Then
                                NotifyIcon1.ShowBalloonTip(2000, "Sistema de monitorización Hectrónica", "ALARMA:La batería del SAI está baja", ToolTipIcon.Warning)
                                lbEstado.Text = "ALARMA:La batería del SAI está baja"
                                TrazaLog.Debug("ALARMA:La batería del SAI está baja")
                                'Compruebo si el usuario ha decidido que realice un apagado por batería baja
                                If (bApagadoBateriaBaja = True) Then
                                    NotifyIcon1.ShowBalloonTip(2000, "Sistema de monitorización Hectrónica", "BATERÍA BAJA: El sistema se apagará en: " & intTiempoApagadoBateriaBaja.ToString, ToolTipIcon.Warning)
                                    TrazaLog.Debug("BATERÍA BAJA: El sistema se apagará en: " & intTiempoApagadoBateriaBaja.ToString)
                                    lbEstado.Text = "BATERÍA BAJA: El sistema se apagará en: " & intTiempoApagadoBateriaBaja.ToString
                                    trdApagadoBateriaBaja = New Threading.Thread(AddressOf ApagadoBateriaBaja)
                                    trdApagadoBateriaBaja.IsBackground = True
                                    trdApagadoBateriaBaja.Start()
                                    intContadorBateriaBaja = intTiempoApagadoBateriaBaja

                                End If

                            End If
                            ' Example: a 120 s shutdown with a 10 s sample time shows 120, 108, 96
                            ' and so on, clamped at 0.
                            If (bApagadoBateriaBaja = True) Then
                                If (bApagadoCancelado = True) Then
                                    lbEstado.Text = "BATERÍA BAJA: Apagado automático cancelado"
                                Else
                                    lbEstado.Text = "BATERÍA BAJA: El sistema se apagará en: " & intContadorBateriaBaja.ToString
                                    intContadorBateriaBaja -= intTiempoMuestreo + 2 'Se le suma al contador la duración de la llamada al modbus para compensar tiempos - 1 segundo de prescisión
                                    If (intContadorBateriaBaja < 0) Then
                                        intContadorBateriaBaja = 0
                                    End If
                                End If
                            End If
                            bTempBateriaBaja = True

                        Else

                            ' Falling edge: aborts the low-battery countdown, so a battery that
                            ' recovers before the timer ends cancels the shutdown.
                            If (bTempBateriaBaja = True) Then
                                If (trdApagadoBateriaBaja IsNot Nothing) Then
                                    trdApagadoBateriaBaja.Abort()
                                End If
                                bTempBateriaBaja = False

                                NotifyIcon1.ShowBalloonTip(2000, "Sistema de monitorización Hectrónica", "FIN ALARMA:La batería del SAI está baja", ToolTipIcon.Info)
                                TrazaLog.Debug("FIN ALARMA:La batería del SAI está baja")
                                lbEstado.Text = "FIN ALARMA:La batería del SAI está baja"

                            End If


                        End If


                        'Compruebo si se agoto la autonomía
                        If (mEstado.BatteryEOD <> 0) Then

                            NotifyIcon1.ShowBalloonTip(2000, "Sistema de monitorización Hectrónica", "AVISO FIN DE AUTONOMÍA", ToolTipIcon.Warning)
                            TrazaLog.Debug("AVISO FIN DE AUTONOMÍA")
                            lbEstado.Text = "AVISO FIN DE AUTONOMÍA"

                            If (bApagadoFinAutonomia = True) Then System.Diagnostics.Process.Start("shutdown.exe", " -s -t 0 -f")

                        End If

                              End Sub)
                End If

                ' A failed Close is only logged; the next pass opens the port again.
                If (m.Close = False) Then
                    TrazaLog.Debug(m.modbusStatus)
                End If


                ' Reached only when the pass did not throw, so after an error the loop retries at
                ' once.
                System.Threading.Thread.Sleep(intTiempoMuestreo * 1000)

            Catch ex As Exception
                ' Closes the port so the next pass's Open can acquire it again.
                m.Close()
                TrazaLog.Error("Error in modbus read: " & ex.Message, ex)
            End Try

        End While

    End Sub
    ''' <summary>
    ''' Restores the form from the tray and hides the tray icon until the form is minimized or
    ''' closed again.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        NotifyIcon1.Visible = False
    End Sub
    ''' <summary>
    ''' Minimizing hides the form and leaves only the tray icon.
    ''' </summary>
    Private Sub frmPrincipal_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        If WindowState = FormWindowState.Minimized Then
            Me.Visible = False
            NotifyIcon1.Visible = True

        End If
    End Sub
    ''' <summary>
    ''' Reads appSettings from the executable's config file. Values are converted implicitly from
    ''' strings, so a non-numeric or non-boolean value throws. Called again from the configuration
    ''' dialogs while sampling runs; the thread picks up the new values on its next use of them, but
    ''' a countdown already sleeping keeps its duration.
    ''' </summary>
    Private Sub InicializaVariables()

        Dim appSettings = ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)

        strPuertoSerie = appSettings.AppSettings.Settings.Item("PuertoSerie").Value
        intTiempoMuestreo = appSettings.AppSettings.Settings.Item("TiempoMuestreo").Value
        bApagadoFalloEntrada = appSettings.AppSettings.Settings.Item("ApagadoFalloEntrada").Value
        intTiempoApagadoFalloEntrada = appSettings.AppSettings.Settings.Item("TiempoApagadoFalloEntrada").Value
        bApagadoBateriaBaja = appSettings.AppSettings.Settings.Item("ApagadoBateriaBaja").Value
        intTiempoApagadoBateriaBaja = appSettings.AppSettings.Settings.Item("TiempoApagadoBateriaBaja").Value
        bApagadoFinAutonomia = appSettings.AppSettings.Settings.Item("ApagadoFinAutonomia").Value

    End Sub

    ''' <summary>
    ''' Ends the logging started in Load. Closing is cancelled except at Windows shutdown, and End
    ''' does not raise this event.
    ''' </summary>
    Private Sub frmPrincipal_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Welvetro.Comun.Utiles.TrazaLog.Finaliza()
    End Sub

    ''' <summary>
    ''' The modal dialog's result decides the reload; settings are re-read only when bAceptar is
    ''' True.
    ''' </summary>
    Private Sub PersonalizarToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PersonalizarToolStripMenuItem.Click
        Dim form As New frmConfiguracion
        form.ShowDialog()
        If (form.bAceptar = True) Then
            InicializaVariables()
        End If

    End Sub

    Private Sub AcercadeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AcercadeToolStripMenuItem.Click
        Dim form As New frmAcercade
        form.ShowDialog()
    End Sub


    ''' <summary>
    ''' Closing is cancelled, so the window close box and Me.Close only hide the form to the tray.
    ''' Only End in the Salir handlers stops the program, or the end of the Windows session.
    ''' </summary>
    Private Sub frmPrincipal_Closing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Lets the Windows session end go ahead; every other close reason is turned into a hide.
        If (e.CloseReason = CloseReason.WindowsShutDown) Then Exit Sub

        e.Cancel = True
        NotifyIcon1.ShowBalloonTip(2000, "Sistema de monitorización Hectrónica", "El sistema de monitorización sigue en ejecución en modo minimizado", ToolTipIcon.Info)
        ' Removes the taskbar entry; MostrarToolStripMenuItem restores it.
        Me.ShowInTaskbar = False
        Me.Hide()
        NotifyIcon1.Visible = True

    End Sub

    ''' <summary>
    ''' Goes through FormClosing, so the form is only hidden to the tray.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        Me.Close()

    End Sub

    Private Sub SalirToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SalirToolStripMenuItem.Click
        ' End terminates the process at once, background and countdown threads included, without
        ' raising FormClosing or FormClosed.
        If (MsgBox("¿Esta seguro que desea cerrar el sistema monitorización UPS Hectrónica?", MsgBoxStyle.YesNo, "Hectrónica") = MsgBoxResult.Yes) Then
            End
        End If


    End Sub

    ''' <summary>
    ''' Brings back the taskbar entry removed in FormClosing before the form is shown.
    ''' </summary>
    Private Sub MostrarToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MostrarToolStripMenuItem.Click
        Me.ShowInTaskbar = True
        Me.Show()
        Me.WindowState = FormWindowState.Normal
    End Sub

    Private Sub ConfiguraciónToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConfiguraciónToolStripMenuItem.Click
        Dim form As New frmConfiguracion
        form.ShowDialog()
        If (form.bAceptar = True) Then
            InicializaVariables()
        End If
    End Sub

    Private Sub AcercadeStripMenuItem_Click(sender As Object, e As EventArgs) Handles AcercadeStripMenuItem.Click
        Dim form As New frmAcercade
        form.ShowDialog()
    End Sub

    Private Sub SalirToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles SalirToolStripMenuItem1.Click
        If (MsgBox("¿Esta seguro que desea cerrar el sistema monitorización UPS Hectrónica?", MsgBoxStyle.YesNo, "Hectrónica") = MsgBoxResult.Yes) Then
            End
        End If
    End Sub

    Private Sub MinimizarToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MinimizarToolStripMenuItem.Click
        ' Same as ToolStripMenuItem1: Close is cancelled in FormClosing and becomes a hide.
        Me.Close()

    End Sub

    Private Sub ConfiguraciónToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ConfiguraciónToolStripMenuItem1.Click

        Dim form As New frmConfiguracion
        form.ShowDialog()
        If (form.bAceptar = True) Then
            InicializaVariables()
        End If
    End Sub

    Private Sub AcerdaDeToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim form As New frmAcercade
        form.ShowDialog()
    End Sub

    Private Sub AcerdaDeToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles AcerdaDeToolStripMenuItem.Click
        Dim form As New frmAcercade
        form.ShowDialog()
    End Sub

    ''' <summary>
    ''' Aborts whichever countdown threads exist and sets the shared flag, so later passes show the
    ''' "cancelado" text while the alarm lasts. The flag stays True until a new countdown starts,
    ''' and it does not affect the end-of-autonomy shutdown.
    ''' </summary>
    Private Sub CancelarApagadoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CancelarApagadoToolStripMenuItem.Click

        If (trdApagadoBateriaBaja IsNot Nothing) Then
            trdApagadoBateriaBaja.Abort()
        End If

        If (trdApagadoEnBateria IsNot Nothing) Then
            trdApagadoEnBateria.Abort()
        End If

        bApagadoCancelado = True

    End Sub

    ''' <summary>
    ''' Same action as CancelarApagadoToolStripMenuItem_Click, for the second menu.
    ''' </summary>
    Private Sub CancelarApagadoToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CancelarApagadoToolStripMenuItem1.Click
        If (trdApagadoBateriaBaja IsNot Nothing) Then
            trdApagadoBateriaBaja.Abort()
        End If

        If (trdApagadoEnBateria IsNot Nothing) Then
            trdApagadoEnBateria.Abort()
        End If
        bApagadoCancelado = True

    End Sub
End Class
