<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPrincipal
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrincipal))
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStripBandeja = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SalirToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MostrarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfiguraciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AcercadeStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblEstadoComunicación = New System.Windows.Forms.Label()
        Me.grpRectifier = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblBypassVoltPH_C = New System.Windows.Forms.Label()
        Me.lblBypassVoltPH_B = New System.Windows.Forms.Label()
        Me.lblBypassVoltPH_A = New System.Windows.Forms.Label()
        Me.grpOutput = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblLoadPercentPh_A = New System.Windows.Forms.Label()
        Me.lblOutputFrequencyPh_A = New System.Windows.Forms.Label()
        Me.lblOutputVoltPh_A = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblBatteryCapacity = New System.Windows.Forms.Label()
        Me.lblBatteryVoltPositive = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.HerramientasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PersonalizarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AyudaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.AcercadeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.picBattery = New System.Windows.Forms.PictureBox()
        Me.picInverter = New System.Windows.Forms.PictureBox()
        Me.picRectifier = New System.Windows.Forms.PictureBox()
        Me.picBypass = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.picFondo = New System.Windows.Forms.PictureBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MenuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinimizarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SalirToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfiguraciónToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AcerdaDeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lbEstado = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnCancelarApagado = New System.Windows.Forms.Button()
        Me.CancelarApagadoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CancelarApagadoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripBandeja.SuspendLayout()
        Me.grpRectifier.SuspendLayout()
        Me.grpOutput.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.picBattery, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picInverter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRectifier, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBypass, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFondo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStripBandeja
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "Dalritia UPS Monitoring"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenuStripBandeja
        '
        Me.ContextMenuStripBandeja.AccessibleDescription = "Menú"
        Me.ContextMenuStripBandeja.AccessibleName = "Menú"
        Me.ContextMenuStripBandeja.AccessibleRole = System.Windows.Forms.AccessibleRole.TitleBar
        Me.ContextMenuStripBandeja.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SalirToolStripMenuItem, Me.CancelarApagadoToolStripMenuItem1, Me.MostrarToolStripMenuItem, Me.ConfiguraciónToolStripMenuItem, Me.AcercadeStripMenuItem})
        Me.ContextMenuStripBandeja.Name = "ContextMenuStripBandeja"
        Me.ContextMenuStripBandeja.Size = New System.Drawing.Size(172, 136)
        '
        'SalirToolStripMenuItem
        '
        Me.SalirToolStripMenuItem.Name = "SalirToolStripMenuItem"
        Me.SalirToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.SalirToolStripMenuItem.Text = "Salir"
        '
        'MostrarToolStripMenuItem
        '
        Me.MostrarToolStripMenuItem.Name = "MostrarToolStripMenuItem"
        Me.MostrarToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.MostrarToolStripMenuItem.Text = "Mostrar"
        '
        'ConfiguraciónToolStripMenuItem
        '
        Me.ConfiguraciónToolStripMenuItem.Name = "ConfiguraciónToolStripMenuItem"
        Me.ConfiguraciónToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.ConfiguraciónToolStripMenuItem.Text = "Configuración"
        '
        'AcercadeStripMenuItem
        '
        Me.AcercadeStripMenuItem.Name = "AcercadeStripMenuItem"
        Me.AcercadeStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.AcercadeStripMenuItem.Text = "Acerca de..."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.Color.Yellow
        Me.Label1.Location = New System.Drawing.Point(14, 545)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(127, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Estado de comunicación:"
        '
        'lblEstadoComunicación
        '
        Me.lblEstadoComunicación.AutoSize = True
        Me.lblEstadoComunicación.BackColor = System.Drawing.Color.Transparent
        Me.lblEstadoComunicación.ForeColor = System.Drawing.Color.Yellow
        Me.lblEstadoComunicación.Location = New System.Drawing.Point(147, 545)
        Me.lblEstadoComunicación.Name = "lblEstadoComunicación"
        Me.lblEstadoComunicación.Size = New System.Drawing.Size(63, 13)
        Me.lblEstadoComunicación.TabIndex = 5
        Me.lblEstadoComunicación.Text = "No iniciada."
        '
        'grpRectifier
        '
        Me.grpRectifier.Controls.Add(Me.Label4)
        Me.grpRectifier.Controls.Add(Me.Label3)
        Me.grpRectifier.Controls.Add(Me.Label2)
        Me.grpRectifier.Controls.Add(Me.lblBypassVoltPH_C)
        Me.grpRectifier.Controls.Add(Me.lblBypassVoltPH_B)
        Me.grpRectifier.Controls.Add(Me.lblBypassVoltPH_A)
        Me.grpRectifier.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpRectifier.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.grpRectifier.Location = New System.Drawing.Point(12, 274)
        Me.grpRectifier.Name = "grpRectifier"
        Me.grpRectifier.Size = New System.Drawing.Size(127, 127)
        Me.grpRectifier.TabIndex = 10
        Me.grpRectifier.TabStop = False
        Me.grpRectifier.Text = "Entrada"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(9, 78)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(27, 19)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "C:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(9, 54)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(27, 19)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "B:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 19)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "A:"
        '
        'lblBypassVoltPH_C
        '
        Me.lblBypassVoltPH_C.AutoSize = True
        Me.lblBypassVoltPH_C.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBypassVoltPH_C.Location = New System.Drawing.Point(36, 78)
        Me.lblBypassVoltPH_C.Name = "lblBypassVoltPH_C"
        Me.lblBypassVoltPH_C.Size = New System.Drawing.Size(46, 19)
        Me.lblBypassVoltPH_C.TabIndex = 8
        Me.lblBypassVoltPH_C.Text = "0.0 V"
        '
        'lblBypassVoltPH_B
        '
        Me.lblBypassVoltPH_B.AutoSize = True
        Me.lblBypassVoltPH_B.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBypassVoltPH_B.Location = New System.Drawing.Point(36, 54)
        Me.lblBypassVoltPH_B.Name = "lblBypassVoltPH_B"
        Me.lblBypassVoltPH_B.Size = New System.Drawing.Size(46, 19)
        Me.lblBypassVoltPH_B.TabIndex = 7
        Me.lblBypassVoltPH_B.Text = "0.0 V"
        '
        'lblBypassVoltPH_A
        '
        Me.lblBypassVoltPH_A.AutoSize = True
        Me.lblBypassVoltPH_A.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBypassVoltPH_A.Location = New System.Drawing.Point(36, 29)
        Me.lblBypassVoltPH_A.Name = "lblBypassVoltPH_A"
        Me.lblBypassVoltPH_A.Size = New System.Drawing.Size(46, 19)
        Me.lblBypassVoltPH_A.TabIndex = 6
        Me.lblBypassVoltPH_A.Text = "0.0 V"
        '
        'grpOutput
        '
        Me.grpOutput.Controls.Add(Me.Label5)
        Me.grpOutput.Controls.Add(Me.Label6)
        Me.grpOutput.Controls.Add(Me.Label7)
        Me.grpOutput.Controls.Add(Me.lblLoadPercentPh_A)
        Me.grpOutput.Controls.Add(Me.lblOutputFrequencyPh_A)
        Me.grpOutput.Controls.Add(Me.lblOutputVoltPh_A)
        Me.grpOutput.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpOutput.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.grpOutput.Location = New System.Drawing.Point(629, 274)
        Me.grpOutput.Name = "grpOutput"
        Me.grpOutput.Size = New System.Drawing.Size(139, 127)
        Me.grpOutput.TabIndex = 11
        Me.grpOutput.TabStop = False
        Me.grpOutput.Text = "Salida"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(7, 78)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 19)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Carga:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(7, 54)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(49, 19)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Frec:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(6, 29)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(50, 19)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Vout:"
        '
        'lblLoadPercentPh_A
        '
        Me.lblLoadPercentPh_A.AutoSize = True
        Me.lblLoadPercentPh_A.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoadPercentPh_A.Location = New System.Drawing.Point(64, 78)
        Me.lblLoadPercentPh_A.Name = "lblLoadPercentPh_A"
        Me.lblLoadPercentPh_A.Size = New System.Drawing.Size(60, 19)
        Me.lblLoadPercentPh_A.TabIndex = 8
        Me.lblLoadPercentPh_A.Text = "00.0 %"
        '
        'lblOutputFrequencyPh_A
        '
        Me.lblOutputFrequencyPh_A.AutoSize = True
        Me.lblOutputFrequencyPh_A.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOutputFrequencyPh_A.Location = New System.Drawing.Point(64, 54)
        Me.lblOutputFrequencyPh_A.Name = "lblOutputFrequencyPh_A"
        Me.lblOutputFrequencyPh_A.Size = New System.Drawing.Size(65, 19)
        Me.lblOutputFrequencyPh_A.TabIndex = 7
        Me.lblOutputFrequencyPh_A.Text = "00.0 Hz"
        '
        'lblOutputVoltPh_A
        '
        Me.lblOutputVoltPh_A.AutoSize = True
        Me.lblOutputVoltPh_A.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOutputVoltPh_A.Location = New System.Drawing.Point(64, 29)
        Me.lblOutputVoltPh_A.Name = "lblOutputVoltPh_A"
        Me.lblOutputVoltPh_A.Size = New System.Drawing.Size(64, 19)
        Me.lblOutputVoltPh_A.TabIndex = 6
        Me.lblOutputVoltPh_A.Text = "000.0 V"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.lblBatteryCapacity)
        Me.GroupBox2.Controls.Add(Me.lblBatteryVoltPositive)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GroupBox2.Location = New System.Drawing.Point(376, 401)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(144, 127)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Batería"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(13, 66)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 19)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Nivel:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(12, 41)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(52, 19)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "VBat:"
        '
        'lblBatteryCapacity
        '
        Me.lblBatteryCapacity.AutoSize = True
        Me.lblBatteryCapacity.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBatteryCapacity.Location = New System.Drawing.Point(68, 66)
        Me.lblBatteryCapacity.Name = "lblBatteryCapacity"
        Me.lblBatteryCapacity.Size = New System.Drawing.Size(69, 19)
        Me.lblBatteryCapacity.TabIndex = 12
        Me.lblBatteryCapacity.Text = "000.0 %"
        '
        'lblBatteryVoltPositive
        '
        Me.lblBatteryVoltPositive.AutoSize = True
        Me.lblBatteryVoltPositive.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBatteryVoltPositive.Location = New System.Drawing.Point(68, 41)
        Me.lblBatteryVoltPositive.Name = "lblBatteryVoltPositive"
        Me.lblBatteryVoltPositive.Size = New System.Drawing.Size(55, 19)
        Me.lblBatteryVoltPositive.TabIndex = 11
        Me.lblBatteryVoltPositive.Text = "00.0 V"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Yellow
        Me.Label12.Location = New System.Drawing.Point(349, 162)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(67, 19)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "Bypass"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Yellow
        Me.Label13.Location = New System.Drawing.Point(249, 293)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(101, 19)
        Me.Label13.TabIndex = 14
        Me.Label13.Text = "Rectificador"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Yellow
        Me.Label14.Location = New System.Drawing.Point(448, 293)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(72, 19)
        Me.Label14.TabIndex = 15
        Me.Label14.Text = "Inversor"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(41, 20)
        Me.ToolStripMenuItem1.Text = "Salir"
        '
        'HerramientasToolStripMenuItem
        '
        Me.HerramientasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PersonalizarToolStripMenuItem})
        Me.HerramientasToolStripMenuItem.Name = "HerramientasToolStripMenuItem"
        Me.HerramientasToolStripMenuItem.Size = New System.Drawing.Size(90, 20)
        Me.HerramientasToolStripMenuItem.Text = "&Herramientas"
        '
        'PersonalizarToolStripMenuItem
        '
        Me.PersonalizarToolStripMenuItem.Name = "PersonalizarToolStripMenuItem"
        Me.PersonalizarToolStripMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.PersonalizarToolStripMenuItem.Text = "&Personalizar"
        '
        'AyudaToolStripMenuItem
        '
        Me.AyudaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripSeparator5, Me.AcercadeToolStripMenuItem})
        Me.AyudaToolStripMenuItem.Name = "AyudaToolStripMenuItem"
        Me.AyudaToolStripMenuItem.Size = New System.Drawing.Size(53, 20)
        Me.AyudaToolStripMenuItem.Text = "Ay&uda"
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        Me.toolStripSeparator5.Size = New System.Drawing.Size(132, 6)
        '
        'AcercadeToolStripMenuItem
        '
        Me.AcercadeToolStripMenuItem.Name = "AcercadeToolStripMenuItem"
        Me.AcercadeToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.AcercadeToolStripMenuItem.Text = "&Acerca de..."
        '
        'picBattery
        '
        Me.picBattery.Image = My.Resources.Resources.IconoBateria
        Me.picBattery.Location = New System.Drawing.Point(244, 429)
        Me.picBattery.Name = "picBattery"
        Me.picBattery.Size = New System.Drawing.Size(106, 93)
        Me.picBattery.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picBattery.TabIndex = 7
        Me.picBattery.TabStop = False
        '
        'picInverter
        '
        Me.picInverter.Image = My.Resources.Resources.IconoInversor
        Me.picInverter.Location = New System.Drawing.Point(429, 315)
        Me.picInverter.Name = "picInverter"
        Me.picInverter.Size = New System.Drawing.Size(106, 65)
        Me.picInverter.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picInverter.TabIndex = 9
        Me.picInverter.TabStop = False
        '
        'picRectifier
        '
        Me.picRectifier.Image = My.Resources.Resources.IconoRectificador
        Me.picRectifier.Location = New System.Drawing.Point(244, 315)
        Me.picRectifier.Name = "picRectifier"
        Me.picRectifier.Size = New System.Drawing.Size(106, 65)
        Me.picRectifier.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picRectifier.TabIndex = 8
        Me.picRectifier.TabStop = False
        '
        'picBypass
        '
        Me.picBypass.Image = My.Resources.Resources.Iconobypass
        Me.picBypass.Location = New System.Drawing.Point(332, 184)
        Me.picBypass.Name = "picBypass"
        Me.picBypass.Size = New System.Drawing.Size(106, 66)
        Me.picBypass.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picBypass.TabIndex = 9
        Me.picBypass.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.LogoDalritia_comprimido
        Me.PictureBox1.Location = New System.Drawing.Point(8, 29)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(207, 136)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'picFondo
        '
        Me.picFondo.Image = My.Resources.Resources.FondoInicial
        Me.picFondo.Location = New System.Drawing.Point(8, 172)
        Me.picFondo.Name = "picFondo"
        Me.picFondo.Size = New System.Drawing.Size(760, 360)
        Me.picFondo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picFondo.TabIndex = 17
        Me.picFondo.TabStop = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ContextMenuStrip = Me.ContextMenuStripBandeja
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.ShowItemToolTips = True
        Me.MenuStrip1.Size = New System.Drawing.Size(777, 24)
        Me.MenuStrip1.TabIndex = 16
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuToolStripMenuItem
        '
        Me.MenuToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MinimizarToolStripMenuItem, Me.SalirToolStripMenuItem1, Me.CancelarApagadoToolStripMenuItem, Me.ConfiguraciónToolStripMenuItem1, Me.AcerdaDeToolStripMenuItem})
        Me.MenuToolStripMenuItem.Name = "MenuToolStripMenuItem"
        Me.MenuToolStripMenuItem.Size = New System.Drawing.Size(50, 20)
        Me.MenuToolStripMenuItem.Text = "Menú"
        '
        'MinimizarToolStripMenuItem
        '
        Me.MinimizarToolStripMenuItem.Name = "MinimizarToolStripMenuItem"
        Me.MinimizarToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.MinimizarToolStripMenuItem.Text = "Minimizar"
        '
        'SalirToolStripMenuItem1
        '
        Me.SalirToolStripMenuItem1.Name = "SalirToolStripMenuItem1"
        Me.SalirToolStripMenuItem1.Size = New System.Drawing.Size(171, 22)
        Me.SalirToolStripMenuItem1.Text = "Salir"
        '
        'ConfiguraciónToolStripMenuItem1
        '
        Me.ConfiguraciónToolStripMenuItem1.Name = "ConfiguraciónToolStripMenuItem1"
        Me.ConfiguraciónToolStripMenuItem1.Size = New System.Drawing.Size(171, 22)
        Me.ConfiguraciónToolStripMenuItem1.Text = "Configuración"
        '
        'AcerdaDeToolStripMenuItem
        '
        Me.AcerdaDeToolStripMenuItem.Name = "AcerdaDeToolStripMenuItem"
        Me.AcerdaDeToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.AcerdaDeToolStripMenuItem.Text = "Acerca de.."
        '
        'lbEstado
        '
        Me.lbEstado.BackColor = System.Drawing.Color.Transparent
        Me.lbEstado.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEstado.ForeColor = System.Drawing.Color.Yellow
        Me.lbEstado.Location = New System.Drawing.Point(372, 69)
        Me.lbEstado.Name = "lbEstado"
        Me.lbEstado.Size = New System.Drawing.Size(393, 50)
        Me.lbEstado.TabIndex = 19
        Me.lbEstado.Text = "."
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Yellow
        Me.Label11.Location = New System.Drawing.Point(246, 69)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(111, 20)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "Estado actual:"
        '
        'btnCancelarApagado
        '
        Me.btnCancelarApagado.BackColor = System.Drawing.Color.Black
        Me.btnCancelarApagado.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelarApagado.ForeColor = System.Drawing.Color.Red
        Me.btnCancelarApagado.Location = New System.Drawing.Point(250, 92)
        Me.btnCancelarApagado.Name = "btnCancelarApagado"
        Me.btnCancelarApagado.Size = New System.Drawing.Size(100, 43)
        Me.btnCancelarApagado.TabIndex = 20
        Me.btnCancelarApagado.Text = "Cancelar Apagado"
        Me.btnCancelarApagado.UseVisualStyleBackColor = False
        Me.btnCancelarApagado.Visible = False
        '
        'CancelarApagadoToolStripMenuItem
        '
        Me.CancelarApagadoToolStripMenuItem.Name = "CancelarApagadoToolStripMenuItem"
        Me.CancelarApagadoToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.CancelarApagadoToolStripMenuItem.Text = "Cancelar Apagado"
        '
        'CancelarApagadoToolStripMenuItem1
        '
        Me.CancelarApagadoToolStripMenuItem1.Name = "CancelarApagadoToolStripMenuItem1"
        Me.CancelarApagadoToolStripMenuItem1.Size = New System.Drawing.Size(171, 22)
        Me.CancelarApagadoToolStripMenuItem1.Text = "Cancelar Apagado"
        '
        'frmPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(777, 567)
        Me.Controls.Add(Me.btnCancelarApagado)
        Me.Controls.Add(Me.lbEstado)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.picBattery)
        Me.Controls.Add(Me.picInverter)
        Me.Controls.Add(Me.picRectifier)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.grpOutput)
        Me.Controls.Add(Me.grpRectifier)
        Me.Controls.Add(Me.picBypass)
        Me.Controls.Add(Me.lblEstadoComunicación)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.picFondo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmPrincipal"
        Me.Text = "Dalritia UPS"
        Me.ContextMenuStripBandeja.ResumeLayout(False)
        Me.grpRectifier.ResumeLayout(False)
        Me.grpRectifier.PerformLayout()
        Me.grpOutput.ResumeLayout(False)
        Me.grpOutput.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.picBattery, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picInverter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRectifier, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBypass, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFondo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents lblEstadoComunicación As Label
    Friend WithEvents picBypass As PictureBox
    Friend WithEvents grpRectifier As GroupBox
    Friend WithEvents picRectifier As PictureBox
    Friend WithEvents grpOutput As GroupBox
    Friend WithEvents picInverter As PictureBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents picBattery As PictureBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lblBypassVoltPH_C As Label
    Friend WithEvents lblBypassVoltPH_B As Label
    Friend WithEvents lblBypassVoltPH_A As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents lblLoadPercentPh_A As Label
    Friend WithEvents lblOutputFrequencyPh_A As Label
    Friend WithEvents lblOutputVoltPh_A As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents lblBatteryCapacity As Label
    Friend WithEvents lblBatteryVoltPositive As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents HerramientasToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PersonalizarToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AyudaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents toolStripSeparator5 As ToolStripSeparator
    Friend WithEvents AcercadeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ContextMenuStripBandeja As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SalirToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MostrarToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ConfiguraciónToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AcercadeStripMenuItem As ToolStripMenuItem
    Friend WithEvents picFondo As PictureBox
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents MenuToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SalirToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ConfiguraciónToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents AcerdaDeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MinimizarToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents lbEstado As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents btnCancelarApagado As Button
    Friend WithEvents CancelarApagadoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CancelarApagadoToolStripMenuItem1 As ToolStripMenuItem

End Class
