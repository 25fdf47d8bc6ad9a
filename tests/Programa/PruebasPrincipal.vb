Imports System.IO
Imports System.Reflection
Imports UPSDalritia

''' <summary>
''' frmPrincipal tal como lo arranca el programa, con el SAI simulado en un pseudo-terminal.
''' </summary>
Public Class PruebasPrincipal

    Private ReadOnly mstrApagados As String = Path.Combine(CarpetaPruebas, "shutdown.log")

    Private Function Apagados() As Integer
        Return If(File.Exists(mstrApagados), File.ReadAllLines(mstrApagados).Length, 0)
    End Function

    ''' <summary>
    ''' Arranca frmPrincipal (Load: configuración, log y muestreo) contra el SAI y ejecuta la prueba;
    ''' al final para los hilos del formulario y deja la configuración como estaba.
    ''' </summary>
    Private Sub ConPrincipal(ByVal pAccion As Action(Of frmPrincipal, SAIEnPuerto), ParamArray pstrClaves() As String)
        Dim objClaves As New Dictionary(Of String, String)
        For i As Integer = 0 To pstrClaves.Length - 1 Step 2
            objClaves(pstrClaves(i)) = LeeConfiguracion(pstrClaves(i))
            Configura(pstrClaves(i), pstrClaves(i + 1))
        Next
        Using objSAI As New SAIEnPuerto()
            Configura("PuertoSerie", objSAI.Puerto)
            EnHiloUI(Sub()
                         Dim objForm As New frmPrincipal
                         Try
                             objForm.Show()
                             pAccion(objForm, objSAI)
                         Finally
                             For Each strHilo As String In {"trd", "trdApagadoEnBateria", "trdApagadoBateriaBaja"}
                                 Dim objHilo = CType(GetType(frmPrincipal).GetField(strHilo, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objForm), Threading.Thread)
                                 If objHilo IsNot Nothing Then objHilo.Abort()
                             Next
                             objForm.NotifyIcon1.Visible = False
                             objForm.Dispose()
                         End Try
                     End Sub)
        End Using
        For Each objClave In objClaves
            Configura(objClave.Key, objClave.Value)
        Next
    End Sub

    <Fact>
    Public Sub Muestreo_MuestraLasMedidasDelSAIEscaladas()
        ConPrincipal(Sub(f, sai)
                         Assert.True(Espera(Function() f.lbEstado.Text = "OK"), f.lblEstadoComunicación.Text)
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
                         Assert.True(Espera(Function() f.lblBypassVoltPH_A.Text = "220V"))
                     End Sub)
    End Sub

    <Fact>
    Public Sub Muestreo_SinSAIElEstadoDeComunicacionLoDice()
        ConPrincipal(Sub(f, sai)
                         Configura("PuertoSerie", Path.Combine(sai.Carpeta, "NOEXISTE"))
                         f.GetType().GetMethod("InicializaVariables", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
                         Assert.True(Espera(Function() f.lblEstadoComunicación.Text = "Puerto Serie no abierto"), f.lblEstadoComunicación.Text)
                     End Sub)
    End Sub

    <Fact>
    Public Sub Estados_BypassNormalYSinCarga()
        ConPrincipal(Sub(f, sai)
                         Assert.True(Espera(Function() f.lbEstado.Text = "OK"))
                         Dim objImagenNormal As Drawing.Image = f.picFondo.Image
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
        Dim intAntes As Integer = Apagados()
        ConPrincipal(Sub(f, sai)
                         Assert.True(Espera(Function() f.lbEstado.Text = "OK"))
                         sai.Registro(4, 88, 1)
                         Assert.True(Espera(Function() f.lbEstado.Text.StartsWith("ALARMA:Fallo en entrada de corriente")), f.lbEstado.Text)
                         Assert.True(f.bTempFalloEntrada)
                         sai.Registro(4, 88, 0)
                         Assert.True(Espera(Function() f.lbEstado.Text.StartsWith("FIN ALARMA:Fallo en entrada de corriente")), f.lbEstado.Text)
                     End Sub, "ApagadoFalloEntrada", "False")
        Dim strLog As String = File.ReadAllText(Path.Combine(CarpetaPruebas, "Logs", "LogUPSDalritia.txt"))
        Assert.Contains("ALARMA:Fallo en entrada de corriente", strLog)
        Assert.Contains("FIN ALARMA:Fallo en entrada de corriente", strLog)
        Assert.Equal(intAntes, Apagados())
    End Sub

    <Fact>
    Public Sub FalloEntrada_ApagaTrasElTiempoConfigurado()
        Dim intAntes As Integer = Apagados()
        ConPrincipal(Sub(f, sai)
                         sai.Registro(4, 88, 1)
                         Assert.True(Espera(Function() f.lbEstado.Text.StartsWith("FALLO ENTRADA CORRIENTE: El sistema se apagará en:")), f.lbEstado.Text)
                         Assert.True(Espera(Function() Apagados() > intAntes, 15))
                     End Sub, "ApagadoFalloEntrada", "True", "TiempoApagadoFalloEntrada", "2")
        Assert.EndsWith("-s -t 0 -f", File.ReadAllLines(mstrApagados).Last())
    End Sub

    <Fact>
    Public Sub CancelarApagado_DesdeElMenuYLaBandejaNoApaga()
        Dim intAntes As Integer = Apagados()
        ConPrincipal(Sub(f, sai)
                         sai.Registro(4, 88, 1)
                         Assert.True(Espera(Function() f.lbEstado.Text.StartsWith("FALLO ENTRADA CORRIENTE: El sistema se apagará en:")), f.lbEstado.Text)
                         f.CancelarApagadoToolStripMenuItem.PerformClick()
                         Assert.True(Espera(Function() f.lbEstado.Text = "FALLO ENTRADA CORRIENTE: Apagado automático cancelado"), f.lbEstado.Text)
                         ' Batería baja con su propia cuenta atrás, cancelada desde la bandeja
                         sai.Registro(4, 107, 1)
                         Assert.True(Espera(Function() f.bTempBateriaBaja))
                         f.CancelarApagadoToolStripMenuItem1.PerformClick()
                         Assert.True(Espera(Function() f.lbEstado.Text = "BATERÍA BAJA: Apagado automático cancelado"), f.lbEstado.Text)
                         Espera(Function() False, 6)
                     End Sub, "ApagadoFalloEntrada", "True", "TiempoApagadoFalloEntrada", "4", "ApagadoBateriaBaja", "True", "TiempoApagadoBateriaBaja", "3")
        Assert.Equal(intAntes, Apagados())
    End Sub

    <Fact>
    Public Sub BateriaBaja_AlarmaYFinDeAlarma()
        ConPrincipal(Sub(f, sai)
                         Assert.True(Espera(Function() f.lbEstado.Text = "OK"))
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
                         sai.Registro(4, 97, 1)
                         Assert.True(Espera(Function() f.lbEstado.Text = "AVISO FIN DE AUTONOMÍA"), f.lbEstado.Text)
                         sai.Registro(4, 97, 0)
                         Espera(Function() False, 3)
                     End Sub, "ApagadoFinAutonomia", pstrApagar)
        Assert.InRange(Apagados() - intAntes, pintApagados, pintApagados * 3)
    End Sub

End Class
