' This dialog edits the program's appSettings (serial port, protocol, device model, sampling time
' and the three shutdown conditions) and switches a per-user Windows startup entry. Load fills the
' combo lists, then copies each stored key into its control. The three time boxes share one
' keystroke filter and the ValidaTiempos check when they lose focus, and each shutdown check box
' enables its own time box. Aceptar writes the controls back through GuardarConfiguracion and
' closes with OK only if that succeeds. Cancelar closes without writing, while the startup check
' box changes the registry at once, whichever button ends the dialog.
Imports System.Configuration
Imports Welvetro.Comun.Utiles

Public Class frmConfiguracion
    ''' <summary>
    ''' Set to True only after Aceptar saved the settings; Cancelar leaves it False.
    ''' </summary>
    Public bAceptar As Boolean = False
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Saving runs before DialogResult is set. GuardarConfiguracion logs its own exceptions; a
        ' failed save says so and leaves the dialog open, so Cancelar is still there.
        If (GuardarConfiguracion() = False) Then
            MsgBox("No se ha podido guardar la configuración", MsgBoxStyle.Exclamation, "Hectrónica")
            Exit Sub
        End If

        bAceptar = True
        'La salida e inicio de la aplicación
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Nothing is written to the config file here, but a startup entry already added or removed
    ''' through chkInicioAplicacion stays as it is.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        'La salida e inicio de la aplicación
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes only into keys that already exist. Settings(key) returns Nothing for a missing key,
    ''' so the .Value assignment throws and is logged. Because Save comes last, none of the earlier
    ''' changes in that call are kept, and False is returned. Save(Modified) writes only changed
    ''' entries, and RefreshSection makes this process read the new values.
    ''' </summary>
    Private Function GuardarConfiguracion() As Boolean

        Dim config As Configuration = Nothing

        Try

            ' Load the configuration information
            config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
            ' Change the value of some settings
            If cmbComPort.SelectedItem IsNot Nothing Then
                ' A combo with no selected item keeps its stored value. For example, a saved port
                ' that is missing from SerialPortNames matches no item when Load sets Text, so
                ' nothing is selected and PuertoSerie is left untouched.
                config.AppSettings.Settings("PuertoSerie").Value = cmbComPort.SelectedItem.ToString
            End If
            If (cmbProtocolo.SelectedItem IsNot Nothing) Then
                config.AppSettings.Settings("Protocolo").Value = cmbProtocolo.SelectedItem.ToString
            End If
            If (cmbTipoSai.SelectedItem IsNot Nothing) Then
                config.AppSettings.Settings("ModeloSAI").Value = cmbTipoSai.SelectedItem.ToString
            End If
            ' Unlike the combos, the text boxes are written as they stand, so an empty box stores
            ' an empty string.
            config.AppSettings.Settings("TiempoMuestreo").Value = txtTiempoMuestreo.Text


            ' Boolean.ToString gives "True" or "False", which is the form CBool reads back in
            ' Load.
            config.AppSettings.Settings("ApagadoFalloEntrada").Value = chkFalloEntrada.Checked.ToString
            ' This is saved even while the box is disabled, so the last time entered survives when
            ' its check box is cleared.
            config.AppSettings.Settings("TiempoApagadoFalloEntrada").Value = txtTiempoDesdeFalloEntrada.Text
            config.AppSettings.Settings("ApagadoBateriaBaja").Value = chkBateriaBaja.Checked.ToString
            config.AppSettings.Settings("TiempoApagadoBateriaBaja").Value = txtTiempoDesdeBatBaja.Text
            config.AppSettings.Settings("ApagadoFinAutonomia").Value = chkFinAutonomia.Checked.ToString

            'Valor fijado por la aplicación
            config.AppSettings.Settings("log.path").Value = Application.StartupPath() & "\Logs"
            ' Both log paths are rebuilt from the executable's folder on every save, so they
            ' follow the program if it is moved.
            config.AppSettings.Settings("log.pathBackup").Value = Application.StartupPath() & "\Logs\Backup"

            ' Save the changes in App.config file.
            config.Save(ConfigurationSaveMode.Modified)

            ' Force a reload of a changed section.
            ConfigurationManager.RefreshSection("appSettings")
            ' Reached only once Save and RefreshSection have both completed.
            Return True

        Catch ex As Exception
            TrazaLog.Error(ex)
            Return False
        Finally
            config = Nothing

        End Try

    End Function

    Private Sub frmConfiguracion_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Only ports present right now are listed. Sorting is by string, so COM10 comes before
        ' COM3.
        For Each sport As String In My.Computer.Ports.SerialPortNames
            cmbComPort.Items.Add(sport)
        Next
        cmbComPort.Sorted = True

        cmbTipoSai.Items.Add("HAT1101S")
      
        cmbProtocolo.Items.Add("MODBUS")

        'Leemos App.config
        Dim config As Configuration = Nothing
        ' Load has no Try, so every key read below must exist. A missing key gives Nothing, and
        ' the .Value access throws out of Load.
        config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
        'Recuperamos los datos
        cmbComPort.Text = config.AppSettings.Settings("PuertoSerie").Value

        cmbTipoSai.Text = config.AppSettings.Settings("ModeloSAI").Value


        cmbProtocolo.Text = config.AppSettings.Settings("Protocolo").Value

        txtTiempoMuestreo.Text = config.AppSettings.Settings("TiempoMuestreo").Value
       

        ' CBool accepts the "True"/"False" that the save writes. An empty or other non-boolean
        ' string throws InvalidCastException.
        chkFalloEntrada.Checked = CBool(config.AppSettings.Settings("ApagadoFalloEntrada").Value)
        txtTiempoDesdeFalloEntrada.Text = config.AppSettings.Settings("TiempoApagadoFalloEntrada").Value

        chkBateriaBaja.Checked = CBool(config.AppSettings.Settings("ApagadoBateriaBaja").Value)
        txtTiempoDesdeBatBaja.Text = config.AppSettings.Settings("TiempoApagadoBateriaBaja").Value

        chkFinAutonomia.Checked = CBool(config.AppSettings.Settings("ApagadoFinAutonomia").Value)

        ' This is set explicitly because CheckedChanged fires only when Checked actually changes.
        ' A stored False leaves the box at its default and raises no event.
        txtTiempoDesdeBatBaja.Enabled = chkBateriaBaja.Checked
        txtTiempoDesdeFalloEntrada.Enabled = chkFalloEntrada.Checked
    End Sub

    Private Sub txtTiempoMuestreo_TextChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' This filters keystrokes only, so pasted text still gets through. Digits pass because
    ''' Int32.TryParse succeeds on the one-character string.
    ''' </summary>
    Private Sub txtTiempoMuestreo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTiempoMuestreo.KeyPress
        Dim number As Integer
        If Int32.TryParse(e.KeyChar, number) Then
            ' number was successfully parsed. 
            ' e.KeyChar will contain the parsed digit
            e.Handled = False
        Else
            'e.KeyChar was not a digit.

            Dim charNumero As Integer = Convert.ToInt32(e.KeyChar)
            If e.KeyChar = "," Then
                e.Handled = False
            ElseIf e.KeyChar = "." Then
                ' '.' becomes ','. ValidaTiempos parses with the current culture, so under a
                ' comma-decimal culture typing "2.5" shows "2,5" and reads as 2.5.
                e.KeyChar = ","
                e.Handled = False
            ElseIf e.KeyChar = "-" Then
                ' The minus sign is allowed while typing, but ValidaTiempos then flags any result
                ' at or below zero, such as "-5".
                e.Handled = False
            ElseIf charNumero = 8 OrElse charNumero = 127 Then
                ' Code 8 is Backspace and 127 is what Ctrl+Backspace sends, so editing keys stay
                ' usable.
                e.Handled = False
            Else
                e.Handled = True
            End If

        End If

    End Sub

    Private Sub txtTiempoDesdeFalloEntrada_TextChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' This is the same filter as txtTiempoMuestreo_KeyPress. A change to one of the three copies
    ''' needs the same change in the others.
    ''' </summary>
    Private Sub txtTiempoDesdeFalloEntrada_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTiempoDesdeFalloEntrada.KeyPress
        Dim number As Integer
        If Int32.TryParse(e.KeyChar, number) Then
            ' number was successfully parsed. 
            ' e.KeyChar will contain the parsed digit
            e.Handled = False
        Else
            'e.KeyChar was not a digit.

            Dim charNumero As Integer = Convert.ToInt32(e.KeyChar)
            If e.KeyChar = "," Then
                e.Handled = False
            ElseIf e.KeyChar = "." Then
                e.KeyChar = ","
                e.Handled = False
            ElseIf e.KeyChar = "-" Then
                e.Handled = False
            ElseIf charNumero = 8 OrElse charNumero = 127 Then
                e.Handled = False
            Else
                e.Handled = True
            End If

        End If

    End Sub

    Private Sub txtTiempoDesdeBatBaja_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub txtTiempoDesdeBatBaja_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTiempoDesdeBatBaja.KeyPress
        Dim number As Integer
        If Int32.TryParse(e.KeyChar, number) Then
            ' number was successfully parsed. 
            ' e.KeyChar will contain the parsed digit
            e.Handled = False
        Else
            'e.KeyChar was not a digit.

            Dim charNumero As Integer = Convert.ToInt32(e.KeyChar)
            If e.KeyChar = "," Then
                e.Handled = False
            ElseIf e.KeyChar = "." Then
                e.KeyChar = ","
                e.Handled = False
            ElseIf e.KeyChar = "-" Then
                e.Handled = False
            ElseIf charNumero = 8 OrElse charNumero = 127 Then
                e.Handled = False
            Else
                e.Handled = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' The Boolean result is ignored and e.Cancel is left unchanged, so focus can still move on.
    ''' The ErrorProvider icon is the only effect.
    ''' </summary>
    Private Sub txtTiempoDesdeBatBaja_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtTiempoDesdeBatBaja.Validating
        ValidaTiempos(sender)
    End Sub

    ''' <summary>
    ''' Returns False and sets an ErrorProvider message for blank, unparsable or non-positive text,
    ''' and clears the message otherwise. For example, "  " and "0" are rejected, and "1,5" is
    ''' accepted under a comma-decimal culture.
    ''' </summary>
    Private Function ValidaTiempos(sender As Object) As Boolean

        Dim bvalido As Boolean = True

        ' sender is late-bound, so any control with a Text property works here.
        If String.IsNullOrEmpty(sender.Text.Trim) Then

            ErrorProvider1.SetError(sender, "Introduzca el valor")
            bvalido = False

        Else
            Dim iValue As Decimal

            If Not Decimal.TryParse(sender.Text.Trim, iValue) Then
                ErrorProvider1.SetError(sender, "Introduzca el valor")
                bvalido = False
            Else
                If iValue <= 0 Then
                    ErrorProvider1.SetError(sender, "Introduzca un valor mayor que cero")
                    bvalido = False
                Else
                    ' String.Empty removes the error icon left by an earlier failed check.
                    ErrorProvider1.SetError(sender, String.Empty)
                    bvalido = True
                End If
               
            End If

        End If

        Return bvalido

    End Function

    Private Sub txtTiempoDesdeFalloEntrada_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtTiempoDesdeFalloEntrada.Validating
        ValidaTiempos(sender)
    End Sub

    Private Sub txtTiempoMuestreo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtTiempoMuestreo.Validating
        ValidaTiempos(sender)
    End Sub

  
    Private Sub chkFalloEntrada_CheckedChanged(sender As Object, e As EventArgs) Handles chkFalloEntrada.CheckedChanged
        txtTiempoDesdeFalloEntrada.Enabled = chkFalloEntrada.Checked
    End Sub

    Private Sub chkBateriaBaja_CheckedChanged(sender As Object, e As EventArgs) Handles chkBateriaBaja.CheckedChanged
        txtTiempoDesdeBatBaja.Enabled = chkBateriaBaja.Checked
    End Sub

    ''' <summary>
    ''' The registry is written as soon as the box is ticked or cleared. The status text that
    ''' start_Up returns is not shown.
    ''' </summary>
    Private Sub chkInicioAplicacion_CheckedChanged(sender As Object, e As EventArgs) Handles chkInicioAplicacion.CheckedChanged
        start_Up(chkInicioAplicacion.Checked)
    End Sub

    ''' <summary>
    ''' This adds or removes a value named after ProductName under the current user's Run key. When
    ''' bCrear is True, the value holds ExecutablePath so Windows launches the program at logon. The
    ''' returned text reports what happened.
    ''' </summary>
    Private Function start_Up(ByVal bCrear As Boolean) As String
        Dim sAppName As String = Application.ProductName
        Dim sResult As String = ""
        Try
            ' Using closes the key on every path, the Return included.
            Using Clave As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey _
            ("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", _
             Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
                With Clave
                    .OpenSubKey _
                    ("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)?.Close()
                    Select Case bCrear
                        Case False
                            ' GetValue falls back to "" when the value is absent, so DeleteValue
                            ' is only called on a name that exists.
                            If .GetValue(sAppName, "").ToString <> "" Then
                                .DeleteValue(sAppName)
                                sResult = "Ok .. clave eliminada"
                            Else
                                sResult = "No se eliminó , por que el programa no iniciaba con windows"
                            End If

                        Case True
                            .SetValue(sAppName, Application.ExecutablePath)
                            Return "Ok .. clave añadida"
                    End Select
                End With
            End Using

        Catch ex As Exception

            ' Registry errors come back as the exception message instead of being thrown to the
            ' caller.
            sResult = ex.Message

        End Try
        Return sResult
    End Function

End Class
