<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formexe
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		Me.InitializeComponent()
    End Sub
	'Form remplace la méthode Dispose pour nettoyer la liste des composants.

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Requise par le Concepteur Windows Form
	'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
	'Elle peut être modifiée à l'aide du Concepteur Windows Form.  Ne la modifiez pas
	'à l'aide de l'éditeur de code.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formexe))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.NotifyIcon2 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.FolderBrowserDialog2 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AboutData2SQLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip2 = New System.Windows.Forms.MenuStrip()
        Me.QuitteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChargementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DémarrerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArrêterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AutomatiqueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CacherToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DonnéesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BaseDeDonnéesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AProposToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisualiseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EffaceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Setup = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Cooling = New System.Windows.Forms.NumericUpDown()
        Me.Heating = New System.Windows.Forms.NumericUpDown()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.WL = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Altitude = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.DataBaseLoading = New System.Windows.Forms.GroupBox()
        Me.GroupVP = New System.Windows.Forms.GroupBox()
        Me.LogEF = New System.Windows.Forms.CheckBox()
        Me.StatusLed = New System.Windows.Forms.PictureBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.VPFichier = New System.Windows.Forms.TextBox()
        Me.VPLastDBRecTZ = New System.Windows.Forms.TextBox()
        Me.VPLastDBTS = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.VPRepert = New System.Windows.Forms.TextBox()
        Me.selRep = New System.Windows.Forms.Button()
        Me.gropencours = New System.Windows.Forms.GroupBox()
        Me.ADir = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.label22 = New System.Windows.Forms.Label()
        Me.ARad = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Auv = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.APluJ = New System.Windows.Forms.TextBox()
        Me.label20 = New System.Windows.Forms.Label()
        Me.APlu = New System.Windows.Forms.TextBox()
        Me.label21 = New System.Windows.Forms.Label()
        Me.ABaro = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.AGust = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.AWind = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AHum = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ATemp = New System.Windows.Forms.TextBox()
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip1.SuspendLayout()
        Me.MenuStrip2.SuspendLayout()
        Me.Setup.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.Cooling, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Heating, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DataBaseLoading.SuspendLayout()
        Me.GroupVP.SuspendLayout()
        CType(Me.StatusLed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gropencours.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox1.Enabled = False
        Me.TextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(6, 27)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(770, 40)
        Me.TextBox1.TabIndex = 20
        Me.TextBox1.Text = "VP2 Data to SQL"
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.TextBox1, "test")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'NotifyIcon2
        '
        Me.NotifyIcon2.Text = "NotifyIcon2"
        Me.NotifyIcon2.Visible = True
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = ""
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutData2SQLToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(162, 26)
        '
        'AboutData2SQLToolStripMenuItem
        '
        Me.AboutData2SQLToolStripMenuItem.Name = "AboutData2SQLToolStripMenuItem"
        Me.AboutData2SQLToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.AboutData2SQLToolStripMenuItem.Text = "About Data2SQL"
        '
        'MenuStrip2
        '
        Me.MenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QuitteToolStripMenuItem, Me.ChargementToolStripMenuItem, Me.CacherToolStripMenuItem, Me.DonnéesToolStripMenuItem, Me.ToolStripMenuItem1})
        Me.MenuStrip2.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip2.Name = "MenuStrip2"
        Me.MenuStrip2.Size = New System.Drawing.Size(789, 24)
        Me.MenuStrip2.TabIndex = 22
        Me.MenuStrip2.Text = "MenuStrip2"
        '
        'QuitteToolStripMenuItem
        '
        Me.QuitteToolStripMenuItem.Name = "QuitteToolStripMenuItem"
        Me.QuitteToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
        Me.QuitteToolStripMenuItem.Text = "Quitte"
        '
        'ChargementToolStripMenuItem
        '
        Me.ChargementToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DémarrerToolStripMenuItem, Me.ArrêterToolStripMenuItem, Me.ToolStripSeparator1, Me.AutomatiqueToolStripMenuItem})
        Me.ChargementToolStripMenuItem.Name = "ChargementToolStripMenuItem"
        Me.ChargementToolStripMenuItem.Size = New System.Drawing.Size(85, 20)
        Me.ChargementToolStripMenuItem.Text = "Chargement"
        '
        'DémarrerToolStripMenuItem
        '
        Me.DémarrerToolStripMenuItem.Name = "DémarrerToolStripMenuItem"
        Me.DémarrerToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.DémarrerToolStripMenuItem.Text = "Démarrer"
        '
        'ArrêterToolStripMenuItem
        '
        Me.ArrêterToolStripMenuItem.Name = "ArrêterToolStripMenuItem"
        Me.ArrêterToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.ArrêterToolStripMenuItem.Text = "Arrêter"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(141, 6)
        '
        'AutomatiqueToolStripMenuItem
        '
        Me.AutomatiqueToolStripMenuItem.CheckOnClick = True
        Me.AutomatiqueToolStripMenuItem.Name = "AutomatiqueToolStripMenuItem"
        Me.AutomatiqueToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.AutomatiqueToolStripMenuItem.Text = "Automatique"
        '
        'CacherToolStripMenuItem
        '
        Me.CacherToolStripMenuItem.Name = "CacherToolStripMenuItem"
        Me.CacherToolStripMenuItem.Size = New System.Drawing.Size(56, 20)
        Me.CacherToolStripMenuItem.Text = "Cacher"
        '
        'DonnéesToolStripMenuItem
        '
        Me.DonnéesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BaseDeDonnéesToolStripMenuItem})
        Me.DonnéesToolStripMenuItem.Name = "DonnéesToolStripMenuItem"
        Me.DonnéesToolStripMenuItem.Size = New System.Drawing.Size(65, 20)
        Me.DonnéesToolStripMenuItem.Text = "Données"
        '
        'BaseDeDonnéesToolStripMenuItem
        '
        Me.BaseDeDonnéesToolStripMenuItem.Name = "BaseDeDonnéesToolStripMenuItem"
        Me.BaseDeDonnéesToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.BaseDeDonnéesToolStripMenuItem.Text = "Base de données"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AProposToolStripMenuItem, Me.LogsToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(24, 20)
        Me.ToolStripMenuItem1.Text = "?"
        '
        'AProposToolStripMenuItem
        '
        Me.AProposToolStripMenuItem.Name = "AProposToolStripMenuItem"
        Me.AProposToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.AProposToolStripMenuItem.Text = "A Propos"
        '
        'LogsToolStripMenuItem
        '
        Me.LogsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VisualiseToolStripMenuItem, Me.EffaceToolStripMenuItem})
        Me.LogsToolStripMenuItem.Name = "LogsToolStripMenuItem"
        Me.LogsToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.LogsToolStripMenuItem.Text = "Logs"
        '
        'VisualiseToolStripMenuItem
        '
        Me.VisualiseToolStripMenuItem.Name = "VisualiseToolStripMenuItem"
        Me.VisualiseToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.VisualiseToolStripMenuItem.Text = "Visualise"
        '
        'EffaceToolStripMenuItem
        '
        Me.EffaceToolStripMenuItem.Name = "EffaceToolStripMenuItem"
        Me.EffaceToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.EffaceToolStripMenuItem.Text = "Efface"
        '
        'Setup
        '
        Me.Setup.BackColor = System.Drawing.Color.NavajoWhite
        Me.Setup.Controls.Add(Me.GroupBox6)
        Me.Setup.Controls.Add(Me.Label10)
        Me.Setup.Controls.Add(Me.Label11)
        Me.Setup.Controls.Add(Me.Altitude)
        Me.Setup.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Setup.ForeColor = System.Drawing.Color.Sienna
        Me.Setup.Location = New System.Drawing.Point(418, 22)
        Me.Setup.Name = "Setup"
        Me.Setup.Size = New System.Drawing.Size(127, 269)
        Me.Setup.TabIndex = 39
        Me.Setup.TabStop = False
        Me.Setup.Text = "Réglages"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.GroupBox3)
        Me.GroupBox6.Controls.Add(Me.WL)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.Location = New System.Drawing.Point(10, 74)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(111, 177)
        Me.GroupBox6.TabIndex = 38
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Degrés jour"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Bisque
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Cooling)
        Me.GroupBox3.Controls.Add(Me.Heating)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 19)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(85, 119)
        Me.GroupBox3.TabIndex = 40
        Me.GroupBox3.TabStop = False
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.PeachPuff
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Green
        Me.Label9.Location = New System.Drawing.Point(12, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(73, 17)
        Me.Label9.TabIndex = 37
        Me.Label9.Text = "Chauffer  si  <"
        '
        'Cooling
        '
        Me.Cooling.Location = New System.Drawing.Point(18, 88)
        Me.Cooling.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.Cooling.Minimum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.Cooling.Name = "Cooling"
        Me.Cooling.Size = New System.Drawing.Size(52, 20)
        Me.Cooling.TabIndex = 38
        Me.Cooling.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Cooling.Value = New Decimal(New Integer() {25, 0, 0, 0})
        '
        'Heating
        '
        Me.Heating.Location = New System.Drawing.Point(18, 36)
        Me.Heating.Maximum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.Heating.Minimum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.Heating.Name = "Heating"
        Me.Heating.Size = New System.Drawing.Size(52, 20)
        Me.Heating.TabIndex = 36
        Me.Heating.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Heating.Value = New Decimal(New Integer() {18, 0, 0, 0})
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.PeachPuff
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Green
        Me.Label13.Location = New System.Drawing.Point(14, 68)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(73, 17)
        Me.Label13.TabIndex = 39
        Me.Label13.Text = "Refroidir si  >"
        '
        'WL
        '
        Me.WL.AutoSize = True
        Me.WL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WL.Location = New System.Drawing.Point(6, 141)
        Me.WL.Name = "WL"
        Me.WL.Size = New System.Drawing.Size(101, 30)
        Me.WL.TabIndex = 42
        Me.WL.Text = "Utiliser données" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "WL : 65°F"
        Me.WL.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.PeachPuff
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Green
        Me.Label10.Location = New System.Drawing.Point(15, 27)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(66, 17)
        Me.Label10.TabIndex = 32
        Me.Label10.Text = "Altitude"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.SandyBrown
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Green
        Me.Label11.Location = New System.Drawing.Point(65, 47)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(21, 20)
        Me.Label11.TabIndex = 34
        Me.Label11.Text = "m"
        '
        'Altitude
        '
        Me.Altitude.AcceptsReturn = True
        Me.Altitude.BackColor = System.Drawing.SystemColors.Window
        Me.Altitude.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Altitude.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Altitude.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Altitude.Location = New System.Drawing.Point(14, 47)
        Me.Altitude.MaxLength = 0
        Me.Altitude.Name = "Altitude"
        Me.Altitude.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Altitude.Size = New System.Drawing.Size(52, 20)
        Me.Altitude.TabIndex = 33
        Me.Altitude.Text = "22"
        Me.Altitude.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("MS Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(17, 294)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(173, 12)
        Me.Label12.TabIndex = 37
        Me.Label12.Text = "Copyright ©  P. Durand 2014"
        '
        'DataBaseLoading
        '
        Me.DataBaseLoading.BackColor = System.Drawing.Color.Bisque
        Me.DataBaseLoading.Controls.Add(Me.GroupVP)
        Me.DataBaseLoading.Controls.Add(Me.Label12)
        Me.DataBaseLoading.Controls.Add(Me.Setup)
        Me.DataBaseLoading.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataBaseLoading.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DataBaseLoading.Location = New System.Drawing.Point(12, 73)
        Me.DataBaseLoading.Name = "DataBaseLoading"
        Me.DataBaseLoading.Padding = New System.Windows.Forms.Padding(10)
        Me.DataBaseLoading.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataBaseLoading.Size = New System.Drawing.Size(558, 318)
        Me.DataBaseLoading.TabIndex = 0
        Me.DataBaseLoading.TabStop = False
        Me.DataBaseLoading.Text = "Chargement de la base de données"
        '
        'GroupVP
        '
        Me.GroupVP.BackColor = System.Drawing.Color.NavajoWhite
        Me.GroupVP.Controls.Add(Me.LogEF)
        Me.GroupVP.Controls.Add(Me.StatusLed)
        Me.GroupVP.Controls.Add(Me.GroupBox2)
        Me.GroupVP.Controls.Add(Me.GroupBox1)
        Me.GroupVP.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupVP.ForeColor = System.Drawing.Color.Sienna
        Me.GroupVP.Location = New System.Drawing.Point(13, 28)
        Me.GroupVP.Name = "GroupVP"
        Me.GroupVP.Size = New System.Drawing.Size(399, 263)
        Me.GroupVP.TabIndex = 38
        Me.GroupVP.TabStop = False
        Me.GroupVP.Text = "Vantage Pro"
        '
        'LogEF
        '
        Me.LogEF.AutoSize = True
        Me.LogEF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LogEF.Location = New System.Drawing.Point(15, 225)
        Me.LogEF.Name = "LogEF"
        Me.LogEF.Size = New System.Drawing.Size(149, 17)
        Me.LogEF.TabIndex = 5
        Me.LogEF.Text = "Logs détaillés  en fonction"
        Me.LogEF.UseVisualStyleBackColor = True
        '
        'StatusLed
        '
        Me.StatusLed.Image = My.Resources.led_orange
        Me.StatusLed.Location = New System.Drawing.Point(334, 224)
        Me.StatusLed.Name = "StatusLed"
        Me.StatusLed.Size = New System.Drawing.Size(28, 25)
        Me.StatusLed.TabIndex = 4
        Me.StatusLed.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.PeachPuff
        Me.GroupBox2.Controls.Add(Me.VPFichier)
        Me.GroupBox2.Controls.Add(Me.VPLastDBRecTZ)
        Me.GroupBox2.Controls.Add(Me.VPLastDBTS)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Green
        Me.GroupBox2.Location = New System.Drawing.Point(6, 96)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(356, 119)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Statut du transfert"
        '
        'VPFichier
        '
        Me.VPFichier.Location = New System.Drawing.Point(200, 82)
        Me.VPFichier.Name = "VPFichier"
        Me.VPFichier.Size = New System.Drawing.Size(146, 20)
        Me.VPFichier.TabIndex = 6
        '
        'VPLastDBRecTZ
        '
        Me.VPLastDBRecTZ.Location = New System.Drawing.Point(200, 52)
        Me.VPLastDBRecTZ.Name = "VPLastDBRecTZ"
        Me.VPLastDBRecTZ.Size = New System.Drawing.Size(146, 20)
        Me.VPLastDBRecTZ.TabIndex = 5
        '
        'VPLastDBTS
        '
        Me.VPLastDBTS.Location = New System.Drawing.Point(200, 22)
        Me.VPLastDBTS.Name = "VPLastDBTS"
        Me.VPLastDBTS.Size = New System.Drawing.Size(146, 20)
        Me.VPLastDBTS.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 54)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(189, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "RecdateTZ Dernier enregistrement DB"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(185, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Timestamp Dernier enregistrement DB"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 83)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Fichier en cours"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.PeachPuff
        Me.GroupBox1.Controls.Add(Me.VPRepert)
        Me.GroupBox1.Controls.Add(Me.selRep)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Green
        Me.GroupBox1.Location = New System.Drawing.Point(6, 21)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(254, 60)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Sélection répertoire fichiers WLK"
        '
        'VPRepert
        '
        Me.VPRepert.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VPRepert.Location = New System.Drawing.Point(6, 19)
        Me.VPRepert.Name = "VPRepert"
        Me.VPRepert.Size = New System.Drawing.Size(176, 21)
        Me.VPRepert.TabIndex = 0
        '
        'selRep
        '
        Me.selRep.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.selRep.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.selRep.Location = New System.Drawing.Point(200, 16)
        Me.selRep.Name = "selRep"
        Me.selRep.Size = New System.Drawing.Size(46, 28)
        Me.selRep.TabIndex = 1
        Me.selRep.Text = ". . ."
        Me.selRep.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.selRep.UseVisualStyleBackColor = False
        '
        'gropencours
        '
        Me.gropencours.Controls.Add(Me.ADir)
        Me.gropencours.Controls.Add(Me.Label8)
        Me.gropencours.Controls.Add(Me.label22)
        Me.gropencours.Controls.Add(Me.ARad)
        Me.gropencours.Controls.Add(Me.Label16)
        Me.gropencours.Controls.Add(Me.Auv)
        Me.gropencours.Controls.Add(Me.Label15)
        Me.gropencours.Controls.Add(Me.APluJ)
        Me.gropencours.Controls.Add(Me.label20)
        Me.gropencours.Controls.Add(Me.APlu)
        Me.gropencours.Controls.Add(Me.label21)
        Me.gropencours.Controls.Add(Me.ABaro)
        Me.gropencours.Controls.Add(Me.Label7)
        Me.gropencours.Controls.Add(Me.AGust)
        Me.gropencours.Controls.Add(Me.Label5)
        Me.gropencours.Controls.Add(Me.AWind)
        Me.gropencours.Controls.Add(Me.Label2)
        Me.gropencours.Controls.Add(Me.AHum)
        Me.gropencours.Controls.Add(Me.Label1)
        Me.gropencours.Controls.Add(Me.ATemp)
        Me.gropencours.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gropencours.Location = New System.Drawing.Point(576, 79)
        Me.gropencours.Name = "gropencours"
        Me.gropencours.Size = New System.Drawing.Size(200, 311)
        Me.gropencours.TabIndex = 23
        Me.gropencours.TabStop = False
        Me.gropencours.Text = "Enregistrement en cours"
        '
        'ADir
        '
        Me.ADir.Enabled = False
        Me.ADir.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ADir.Location = New System.Drawing.Point(152, 83)
        Me.ADir.Name = "ADir"
        Me.ADir.Size = New System.Drawing.Size(42, 20)
        Me.ADir.TabIndex = 19
        Me.ADir.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(17, 86)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 13)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Direction du vent"
        '
        'label22
        '
        Me.label22.AutoSize = True
        Me.label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label22.Location = New System.Drawing.Point(17, 226)
        Me.label22.Name = "label22"
        Me.label22.Size = New System.Drawing.Size(65, 13)
        Me.label22.TabIndex = 17
        Me.label22.Text = "Pluie du jour"
        '
        'ARad
        '
        Me.ARad.Enabled = False
        Me.ARad.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ARad.Location = New System.Drawing.Point(152, 279)
        Me.ARad.Name = "ARad"
        Me.ARad.Size = New System.Drawing.Size(42, 20)
        Me.ARad.TabIndex = 16
        Me.ARad.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(17, 282)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(125, 13)
        Me.Label16.TabIndex = 15
        Me.Label16.Text = "Radiations solaires W/m²" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Auv
        '
        Me.Auv.Enabled = False
        Me.Auv.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Auv.Location = New System.Drawing.Point(152, 251)
        Me.Auv.Name = "Auv"
        Me.Auv.Size = New System.Drawing.Size(42, 20)
        Me.Auv.TabIndex = 14
        Me.Auv.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(17, 254)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(22, 13)
        Me.Label15.TabIndex = 13
        Me.Label15.Text = "UV"
        '
        'APluJ
        '
        Me.APluJ.Enabled = False
        Me.APluJ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.APluJ.Location = New System.Drawing.Point(152, 223)
        Me.APluJ.Name = "APluJ"
        Me.APluJ.Size = New System.Drawing.Size(42, 20)
        Me.APluJ.TabIndex = 12
        Me.APluJ.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'label20
        '
        Me.label20.AutoSize = True
        Me.label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label20.Location = New System.Drawing.Point(17, 198)
        Me.label20.Name = "label20"
        Me.label20.Size = New System.Drawing.Size(88, 13)
        Me.label20.TabIndex = 11
        Me.label20.Text = "Pluie instantanée"
        '
        'APlu
        '
        Me.APlu.Enabled = False
        Me.APlu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.APlu.Location = New System.Drawing.Point(152, 195)
        Me.APlu.Name = "APlu"
        Me.APlu.Size = New System.Drawing.Size(42, 20)
        Me.APlu.TabIndex = 10
        Me.APlu.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'label21
        '
        Me.label21.AutoSize = True
        Me.label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label21.Location = New System.Drawing.Point(17, 170)
        Me.label21.Name = "label21"
        Me.label21.Size = New System.Drawing.Size(84, 13)
        Me.label21.TabIndex = 9
        Me.label21.Text = "Pression relative"
        '
        'ABaro
        '
        Me.ABaro.Enabled = False
        Me.ABaro.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ABaro.Location = New System.Drawing.Point(152, 167)
        Me.ABaro.Name = "ABaro"
        Me.ABaro.Size = New System.Drawing.Size(42, 20)
        Me.ABaro.TabIndex = 8
        Me.ABaro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(17, 142)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(43, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Rafales"
        '
        'AGust
        '
        Me.AGust.Enabled = False
        Me.AGust.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AGust.Location = New System.Drawing.Point(152, 139)
        Me.AGust.Name = "AGust"
        Me.AGust.Size = New System.Drawing.Size(42, 20)
        Me.AGust.TabIndex = 6
        Me.AGust.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(17, 114)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Vitesse du vent"
        '
        'AWind
        '
        Me.AWind.Enabled = False
        Me.AWind.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AWind.Location = New System.Drawing.Point(152, 111)
        Me.AWind.Name = "AWind"
        Me.AWind.Size = New System.Drawing.Size(42, 20)
        Me.AWind.TabIndex = 4
        Me.AWind.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(17, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Humidité extérieure"
        '
        'AHum
        '
        Me.AHum.Enabled = False
        Me.AHum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AHum.Location = New System.Drawing.Point(152, 55)
        Me.AHum.Name = "AHum"
        Me.AHum.Size = New System.Drawing.Size(42, 20)
        Me.AHum.TabIndex = 2
        Me.AHum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(17, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(116, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Température extérieure"
        '
        'ATemp
        '
        Me.ATemp.Enabled = False
        Me.ATemp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ATemp.Location = New System.Drawing.Point(152, 27)
        Me.ATemp.Name = "ATemp"
        Me.ATemp.Size = New System.Drawing.Size(42, 20)
        Me.ATemp.TabIndex = 0
        Me.ATemp.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Timer3
        '
        Me.Timer3.Enabled = True
        Me.Timer3.Interval = 5000
        '
        'Timer2
        '
        Me.Timer2.Interval = 30000
        '
        'formexe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Linen
        Me.ClientSize = New System.Drawing.Size(789, 397)
        Me.Controls.Add(Me.gropencours)
        Me.Controls.Add(Me.MenuStrip2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.DataBaseLoading)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Green
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "formexe"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "VP2SQL"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.MenuStrip2.ResumeLayout(False)
        Me.MenuStrip2.PerformLayout()
        Me.Setup.ResumeLayout(False)
        Me.Setup.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.Cooling, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Heating, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DataBaseLoading.ResumeLayout(False)
        Me.DataBaseLoading.PerformLayout()
        Me.GroupVP.ResumeLayout(False)
        Me.GroupVP.PerformLayout()
        CType(Me.StatusLed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gropencours.ResumeLayout(False)
        Me.gropencours.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AboutData2SQLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
#End Region
End Class
