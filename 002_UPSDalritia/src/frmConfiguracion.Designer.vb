<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfiguracion
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbProtocolo = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbTipoSai = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbComPort = New System.Windows.Forms.ComboBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.txtTiempoMuestreo = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkFinAutonomia = New System.Windows.Forms.CheckBox()
        Me.chkBateriaBaja = New System.Windows.Forms.CheckBox()
        Me.chkFalloEntrada = New System.Windows.Forms.CheckBox()
        Me.txtTiempoDesdeBatBaja = New System.Windows.Forms.TextBox()
        Me.txtTiempoDesdeFalloEntrada = New System.Windows.Forms.TextBox()
        Me.chkInicioAplicacion = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(304, 333)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Aceptar"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancelar"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtTiempoMuestreo)
        Me.GroupBox5.Controls.Add(Me.Label5)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Controls.Add(Me.cmbProtocolo)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Controls.Add(Me.cmbTipoSai)
        Me.GroupBox5.Controls.Add(Me.Label2)
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Controls.Add(Me.cmbComPort)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(438, 139)
        Me.GroupBox5.TabIndex = 15
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Comunicación"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 81)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Protocolo de comunicación"
        '
        'cmbProtocolo
        '
        Me.cmbProtocolo.FormattingEnabled = True
        Me.cmbProtocolo.Location = New System.Drawing.Point(162, 78)
        Me.cmbProtocolo.Name = "cmbProtocolo"
        Me.cmbProtocolo.Size = New System.Drawing.Size(106, 21)
        Me.cmbProtocolo.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Tipo de SAI"
        '
        'cmbTipoSai
        '
        Me.cmbTipoSai.FormattingEnabled = True
        Me.cmbTipoSai.Location = New System.Drawing.Point(162, 51)
        Me.cmbTipoSai.Name = "cmbTipoSai"
        Me.cmbTipoSai.Size = New System.Drawing.Size(106, 21)
        Me.cmbTipoSai.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(107, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Puerto comunicación"
        '
        'Label7
        '
        Me.Label7.AccessibleRole = System.Windows.Forms.AccessibleRole.TitleBar
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(274, 27)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(79, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "115200, n, 8, 1"
        '
        'cmbComPort
        '
        Me.cmbComPort.FormattingEnabled = True
        Me.cmbComPort.Location = New System.Drawing.Point(162, 24)
        Me.cmbComPort.Name = "cmbComPort"
        Me.cmbComPort.Size = New System.Drawing.Size(106, 21)
        Me.cmbComPort.TabIndex = 5
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'txtTiempoMuestreo
        '
        Me.txtTiempoMuestreo.Enabled = False
        Me.txtTiempoMuestreo.Location = New System.Drawing.Point(227, 111)
        Me.txtTiempoMuestreo.Name = "txtTiempoMuestreo"
        Me.txtTiempoMuestreo.Size = New System.Drawing.Size(41, 20)
        Me.txtTiempoMuestreo.TabIndex = 22
        Me.txtTiempoMuestreo.Text = "10"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 114)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(158, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Tiempo de muestreo (segundos)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkInicioAplicacion)
        Me.GroupBox1.Controls.Add(Me.chkFinAutonomia)
        Me.GroupBox1.Controls.Add(Me.chkBateriaBaja)
        Me.GroupBox1.Controls.Add(Me.chkFalloEntrada)
        Me.GroupBox1.Controls.Add(Me.txtTiempoDesdeBatBaja)
        Me.GroupBox1.Controls.Add(Me.txtTiempoDesdeFalloEntrada)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 157)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(438, 166)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Control"
        '
        'chkFinAutonomia
        '
        Me.chkFinAutonomia.AutoSize = True
        Me.chkFinAutonomia.Location = New System.Drawing.Point(6, 137)
        Me.chkFinAutonomia.Name = "chkFinAutonomia"
        Me.chkFinAutonomia.Size = New System.Drawing.Size(198, 17)
        Me.chkFinAutonomia.TabIndex = 28
        Me.chkFinAutonomia.Text = "Apagar al detectar fín de autonomía"
        Me.chkFinAutonomia.UseVisualStyleBackColor = True
        '
        'chkBateriaBaja
        '
        Me.chkBateriaBaja.AutoSize = True
        Me.chkBateriaBaja.Location = New System.Drawing.Point(6, 102)
        Me.chkBateriaBaja.Name = "chkBateriaBaja"
        Me.chkBateriaBaja.Size = New System.Drawing.Size(346, 17)
        Me.chkBateriaBaja.TabIndex = 27
        Me.chkBateriaBaja.Text = "Apagar al recibir aviso de batería baja. (tiempo de apagado en seg.)"
        Me.chkBateriaBaja.UseVisualStyleBackColor = True
        '
        'chkFalloEntrada
        '
        Me.chkFalloEntrada.AutoSize = True
        Me.chkFalloEntrada.Location = New System.Drawing.Point(6, 69)
        Me.chkFalloEntrada.Name = "chkFalloEntrada"
        Me.chkFalloEntrada.Size = New System.Drawing.Size(382, 17)
        Me.chkFalloEntrada.TabIndex = 26
        Me.chkFalloEntrada.Text = "Apagar al detectar fallo en tensión de entrada. (tiempo de apagado en seg.)"
        Me.chkFalloEntrada.UseVisualStyleBackColor = True
        '
        'txtTiempoDesdeBatBaja
        '
        Me.txtTiempoDesdeBatBaja.Location = New System.Drawing.Point(389, 102)
        Me.txtTiempoDesdeBatBaja.Name = "txtTiempoDesdeBatBaja"
        Me.txtTiempoDesdeBatBaja.Size = New System.Drawing.Size(41, 20)
        Me.txtTiempoDesdeBatBaja.TabIndex = 25
        Me.txtTiempoDesdeBatBaja.Text = "10"
        '
        'txtTiempoDesdeFalloEntrada
        '
        Me.txtTiempoDesdeFalloEntrada.Location = New System.Drawing.Point(389, 67)
        Me.txtTiempoDesdeFalloEntrada.Name = "txtTiempoDesdeFalloEntrada"
        Me.txtTiempoDesdeFalloEntrada.Size = New System.Drawing.Size(41, 20)
        Me.txtTiempoDesdeFalloEntrada.TabIndex = 24
        Me.txtTiempoDesdeFalloEntrada.Text = "10"
        '
        'chkInicioAplicacion
        '
        Me.chkInicioAplicacion.AutoSize = True
        Me.chkInicioAplicacion.Location = New System.Drawing.Point(6, 33)
        Me.chkInicioAplicacion.Name = "chkInicioAplicacion"
        Me.chkInicioAplicacion.Size = New System.Drawing.Size(303, 17)
        Me.chkInicioAplicacion.TabIndex = 29
        Me.chkInicioAplicacion.Text = "Iniciar UPSHectrónica automáticamente al iniciar Windows"
        Me.chkInicioAplicacion.UseVisualStyleBackColor = True
        '
        'frmConfiguracion
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(462, 374)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfiguracion"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuración"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cmbTipoSai As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents cmbComPort As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cmbProtocolo As ComboBox
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents txtTiempoMuestreo As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents chkFinAutonomia As CheckBox
    Friend WithEvents chkBateriaBaja As CheckBox
    Friend WithEvents chkFalloEntrada As CheckBox
    Friend WithEvents txtTiempoDesdeBatBaja As TextBox
    Friend WithEvents txtTiempoDesdeFalloEntrada As TextBox
    Friend WithEvents chkInicioAplicacion As CheckBox
End Class
