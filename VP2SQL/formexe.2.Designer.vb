<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class formexe
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formexe))
        gropencours = New System.Windows.Forms.GroupBox()
        ADir = New System.Windows.Forms.TextBox()
        Label8 = New System.Windows.Forms.Label()
        label22 = New System.Windows.Forms.Label()
        ARad = New System.Windows.Forms.TextBox()
        Label16 = New System.Windows.Forms.Label()
        Auv = New System.Windows.Forms.TextBox()
        Label15 = New System.Windows.Forms.Label()
        APluJ = New System.Windows.Forms.TextBox()
        label20 = New System.Windows.Forms.Label()
        APlu = New System.Windows.Forms.TextBox()
        label21 = New System.Windows.Forms.Label()
        ABaro = New System.Windows.Forms.TextBox()
        Label7 = New System.Windows.Forms.Label()
        AGust = New System.Windows.Forms.TextBox()
        Label5 = New System.Windows.Forms.Label()
        AWind = New System.Windows.Forms.TextBox()
        Label2 = New System.Windows.Forms.Label()
        AHum = New System.Windows.Forms.TextBox()
        Label1 = New System.Windows.Forms.Label()
        ATemp = New System.Windows.Forms.TextBox()
        MenuStrip2 = New System.Windows.Forms.MenuStrip()
        QuitteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        ChargementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        DémarrerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        ArrêterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        AutomatiqueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CacherToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        DonnéesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        BaseDeDonnéesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        LangueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        EspagnolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        FrançaisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        AnglaisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        AProposToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        LogsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        VisualiseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        EffaceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        TextBox1 = New System.Windows.Forms.TextBox()
        DataBaseLoading = New System.Windows.Forms.GroupBox()
        GroupVP = New System.Windows.Forms.GroupBox()
        LogEF = New System.Windows.Forms.CheckBox()
        StatusLed = New System.Windows.Forms.PictureBox()
        GroupBox2 = New System.Windows.Forms.GroupBox()
        VPFichier = New System.Windows.Forms.TextBox()
        VPLastDBRecTZ = New System.Windows.Forms.TextBox()
        VPLastDBTS = New System.Windows.Forms.TextBox()
        Label6 = New System.Windows.Forms.Label()
        Label4 = New System.Windows.Forms.Label()
        Label3 = New System.Windows.Forms.Label()
        GroupBox1 = New System.Windows.Forms.GroupBox()
        VPRepert = New System.Windows.Forms.TextBox()
        selRep = New System.Windows.Forms.Button()
        Label12 = New System.Windows.Forms.Label()
        Setup = New System.Windows.Forms.GroupBox()
        UTC = New System.Windows.Forms.CheckBox()
        GroupBox6 = New System.Windows.Forms.GroupBox()
        GroupBox3 = New System.Windows.Forms.GroupBox()
        Label9 = New System.Windows.Forms.Label()
        Cooling = New System.Windows.Forms.NumericUpDown()
        Heating = New System.Windows.Forms.NumericUpDown()
        Label13 = New System.Windows.Forms.Label()
        WL = New System.Windows.Forms.CheckBox()
        Label10 = New System.Windows.Forms.Label()
        Label11 = New System.Windows.Forms.Label()
        Altitude = New System.Windows.Forms.TextBox()
        FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Timer3 = New System.Windows.Forms.Timer(components)
        Timer2 = New System.Windows.Forms.Timer(components)
        OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        NotifyIcon2 = New System.Windows.Forms.NotifyIcon(components)
        ToolTip2 = New System.Windows.Forms.ToolTip(components)
        SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        FolderBrowserDialog2 = New System.Windows.Forms.FolderBrowserDialog()
        T1 = New System.Windows.Forms.Timer(components)
        gropencours.SuspendLayout()
        MenuStrip2.SuspendLayout()
        DataBaseLoading.SuspendLayout()
        GroupVP.SuspendLayout()
        CType(StatusLed, System.ComponentModel.ISupportInitialize).BeginInit()
        GroupBox2.SuspendLayout()
        GroupBox1.SuspendLayout()
        Setup.SuspendLayout()
        GroupBox6.SuspendLayout()
        GroupBox3.SuspendLayout()
        CType(Cooling, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Heating, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' gropencours
        ' 
        gropencours.Controls.Add(ADir)
        gropencours.Controls.Add(Label8)
        gropencours.Controls.Add(label22)
        gropencours.Controls.Add(ARad)
        gropencours.Controls.Add(Label16)
        gropencours.Controls.Add(Auv)
        gropencours.Controls.Add(Label15)
        gropencours.Controls.Add(APluJ)
        gropencours.Controls.Add(label20)
        gropencours.Controls.Add(APlu)
        gropencours.Controls.Add(label21)
        gropencours.Controls.Add(ABaro)
        gropencours.Controls.Add(Label7)
        gropencours.Controls.Add(AGust)
        gropencours.Controls.Add(Label5)
        gropencours.Controls.Add(AWind)
        gropencours.Controls.Add(Label2)
        gropencours.Controls.Add(AHum)
        gropencours.Controls.Add(Label1)
        gropencours.Controls.Add(ATemp)
        resources.ApplyResources(gropencours, "gropencours")
        gropencours.Name = "gropencours"
        gropencours.TabStop = False
        ' 
        ' ADir
        ' 
        resources.ApplyResources(ADir, "ADir")
        ADir.Name = "ADir"
        ' 
        ' Label8
        ' 
        resources.ApplyResources(Label8, "Label8")
        Label8.Name = "Label8"
        ' 
        ' label22
        ' 
        resources.ApplyResources(label22, "label22")
        label22.Name = "label22"
        ' 
        ' ARad
        ' 
        resources.ApplyResources(ARad, "ARad")
        ARad.Name = "ARad"
        ' 
        ' Label16
        ' 
        resources.ApplyResources(Label16, "Label16")
        Label16.Name = "Label16"
        ' 
        ' Auv
        ' 
        resources.ApplyResources(Auv, "Auv")
        Auv.Name = "Auv"
        ' 
        ' Label15
        ' 
        resources.ApplyResources(Label15, "Label15")
        Label15.Name = "Label15"
        ' 
        ' APluJ
        ' 
        resources.ApplyResources(APluJ, "APluJ")
        APluJ.Name = "APluJ"
        ' 
        ' label20
        ' 
        resources.ApplyResources(label20, "label20")
        label20.Name = "label20"
        ' 
        ' APlu
        ' 
        resources.ApplyResources(APlu, "APlu")
        APlu.Name = "APlu"
        ' 
        ' label21
        ' 
        resources.ApplyResources(label21, "label21")
        label21.Name = "label21"
        ' 
        ' ABaro
        ' 
        resources.ApplyResources(ABaro, "ABaro")
        ABaro.Name = "ABaro"
        ' 
        ' Label7
        ' 
        resources.ApplyResources(Label7, "Label7")
        Label7.Name = "Label7"
        ' 
        ' AGust
        ' 
        resources.ApplyResources(AGust, "AGust")
        AGust.Name = "AGust"
        ' 
        ' Label5
        ' 
        resources.ApplyResources(Label5, "Label5")
        Label5.Name = "Label5"
        ' 
        ' AWind
        ' 
        resources.ApplyResources(AWind, "AWind")
        AWind.Name = "AWind"
        ' 
        ' Label2
        ' 
        resources.ApplyResources(Label2, "Label2")
        Label2.Name = "Label2"
        ' 
        ' AHum
        ' 
        resources.ApplyResources(AHum, "AHum")
        AHum.Name = "AHum"
        ' 
        ' Label1
        ' 
        resources.ApplyResources(Label1, "Label1")
        Label1.Name = "Label1"
        ' 
        ' ATemp
        ' 
        resources.ApplyResources(ATemp, "ATemp")
        ATemp.Name = "ATemp"
        ' 
        ' MenuStrip2
        ' 
        MenuStrip2.Items.AddRange(New ToolStripItem() {QuitteToolStripMenuItem, ChargementToolStripMenuItem, CacherToolStripMenuItem, DonnéesToolStripMenuItem, LangueToolStripMenuItem, ToolStripMenuItem1})
        resources.ApplyResources(MenuStrip2, "MenuStrip2")
        MenuStrip2.Name = "MenuStrip2"
        ' 
        ' QuitteToolStripMenuItem
        ' 
        QuitteToolStripMenuItem.Name = "QuitteToolStripMenuItem"
        resources.ApplyResources(QuitteToolStripMenuItem, "QuitteToolStripMenuItem")
        ' 
        ' ChargementToolStripMenuItem
        ' 
        ChargementToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {DémarrerToolStripMenuItem, ArrêterToolStripMenuItem, ToolStripSeparator1, AutomatiqueToolStripMenuItem})
        ChargementToolStripMenuItem.Name = "ChargementToolStripMenuItem"
        resources.ApplyResources(ChargementToolStripMenuItem, "ChargementToolStripMenuItem")
        ' 
        ' DémarrerToolStripMenuItem
        ' 
        DémarrerToolStripMenuItem.Name = "DémarrerToolStripMenuItem"
        resources.ApplyResources(DémarrerToolStripMenuItem, "DémarrerToolStripMenuItem")
        ' 
        ' ArrêterToolStripMenuItem
        ' 
        ArrêterToolStripMenuItem.Name = "ArrêterToolStripMenuItem"
        resources.ApplyResources(ArrêterToolStripMenuItem, "ArrêterToolStripMenuItem")
        ' 
        ' ToolStripSeparator1
        ' 
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(ToolStripSeparator1, "ToolStripSeparator1")
        ' 
        ' AutomatiqueToolStripMenuItem
        ' 
        AutomatiqueToolStripMenuItem.CheckOnClick = True
        AutomatiqueToolStripMenuItem.Name = "AutomatiqueToolStripMenuItem"
        resources.ApplyResources(AutomatiqueToolStripMenuItem, "AutomatiqueToolStripMenuItem")
        ' 
        ' CacherToolStripMenuItem
        ' 
        CacherToolStripMenuItem.Name = "CacherToolStripMenuItem"
        resources.ApplyResources(CacherToolStripMenuItem, "CacherToolStripMenuItem")
        ' 
        ' DonnéesToolStripMenuItem
        ' 
        DonnéesToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {BaseDeDonnéesToolStripMenuItem})
        DonnéesToolStripMenuItem.Name = "DonnéesToolStripMenuItem"
        resources.ApplyResources(DonnéesToolStripMenuItem, "DonnéesToolStripMenuItem")
        ' 
        ' BaseDeDonnéesToolStripMenuItem
        ' 
        BaseDeDonnéesToolStripMenuItem.Name = "BaseDeDonnéesToolStripMenuItem"
        resources.ApplyResources(BaseDeDonnéesToolStripMenuItem, "BaseDeDonnéesToolStripMenuItem")
        ' 
        ' LangueToolStripMenuItem
        ' 
        LangueToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {EspagnolToolStripMenuItem, FrançaisToolStripMenuItem, AnglaisToolStripMenuItem})
        LangueToolStripMenuItem.Name = "LangueToolStripMenuItem"
        resources.ApplyResources(LangueToolStripMenuItem, "LangueToolStripMenuItem")
        ' 
        ' EspagnolToolStripMenuItem
        ' 
        EspagnolToolStripMenuItem.Name = "EspagnolToolStripMenuItem"
        resources.ApplyResources(EspagnolToolStripMenuItem, "EspagnolToolStripMenuItem")
        ' 
        ' FrançaisToolStripMenuItem
        ' 
        FrançaisToolStripMenuItem.Name = "FrançaisToolStripMenuItem"
        resources.ApplyResources(FrançaisToolStripMenuItem, "FrançaisToolStripMenuItem")
        ' 
        ' AnglaisToolStripMenuItem
        ' 
        AnglaisToolStripMenuItem.Name = "AnglaisToolStripMenuItem"
        resources.ApplyResources(AnglaisToolStripMenuItem, "AnglaisToolStripMenuItem")
        ' 
        ' ToolStripMenuItem1
        ' 
        ToolStripMenuItem1.DropDownItems.AddRange(New ToolStripItem() {AProposToolStripMenuItem, LogsToolStripMenuItem})
        ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        resources.ApplyResources(ToolStripMenuItem1, "ToolStripMenuItem1")
        ' 
        ' AProposToolStripMenuItem
        ' 
        AProposToolStripMenuItem.Name = "AProposToolStripMenuItem"
        resources.ApplyResources(AProposToolStripMenuItem, "AProposToolStripMenuItem")
        ' 
        ' LogsToolStripMenuItem
        ' 
        LogsToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {VisualiseToolStripMenuItem, EffaceToolStripMenuItem})
        LogsToolStripMenuItem.Name = "LogsToolStripMenuItem"
        resources.ApplyResources(LogsToolStripMenuItem, "LogsToolStripMenuItem")
        ' 
        ' VisualiseToolStripMenuItem
        ' 
        VisualiseToolStripMenuItem.Name = "VisualiseToolStripMenuItem"
        resources.ApplyResources(VisualiseToolStripMenuItem, "VisualiseToolStripMenuItem")
        ' 
        ' EffaceToolStripMenuItem
        ' 
        EffaceToolStripMenuItem.Name = "EffaceToolStripMenuItem"
        resources.ApplyResources(EffaceToolStripMenuItem, "EffaceToolStripMenuItem")
        ' 
        ' TextBox1
        ' 
        TextBox1.BackColor = Color.FromArgb(CByte(255), CByte(224), CByte(192))
        TextBox1.BorderStyle = BorderStyle.FixedSingle
        resources.ApplyResources(TextBox1, "TextBox1")
        TextBox1.Name = "TextBox1"
        ' 
        ' DataBaseLoading
        ' 
        DataBaseLoading.BackColor = Color.Bisque
        DataBaseLoading.Controls.Add(GroupVP)
        DataBaseLoading.Controls.Add(Label12)
        DataBaseLoading.Controls.Add(Setup)
        resources.ApplyResources(DataBaseLoading, "DataBaseLoading")
        DataBaseLoading.ForeColor = SystemColors.ControlText
        DataBaseLoading.Name = "DataBaseLoading"
        DataBaseLoading.TabStop = False
        ' 
        ' GroupVP
        ' 
        GroupVP.BackColor = Color.NavajoWhite
        GroupVP.Controls.Add(LogEF)
        GroupVP.Controls.Add(StatusLed)
        GroupVP.Controls.Add(GroupBox2)
        GroupVP.Controls.Add(GroupBox1)
        resources.ApplyResources(GroupVP, "GroupVP")
        GroupVP.ForeColor = Color.Sienna
        GroupVP.Name = "GroupVP"
        GroupVP.TabStop = False
        ' 
        ' LogEF
        ' 
        resources.ApplyResources(LogEF, "LogEF")
        LogEF.Name = "LogEF"
        LogEF.UseVisualStyleBackColor = True
        ' 
        ' StatusLed
        ' 
        resources.ApplyResources(StatusLed, "StatusLed")
        StatusLed.Name = "StatusLed"
        StatusLed.TabStop = False
        ' 
        ' GroupBox2
        ' 
        GroupBox2.BackColor = Color.PeachPuff
        GroupBox2.Controls.Add(VPFichier)
        GroupBox2.Controls.Add(VPLastDBRecTZ)
        GroupBox2.Controls.Add(VPLastDBTS)
        GroupBox2.Controls.Add(Label6)
        GroupBox2.Controls.Add(Label4)
        GroupBox2.Controls.Add(Label3)
        resources.ApplyResources(GroupBox2, "GroupBox2")
        GroupBox2.ForeColor = Color.Green
        GroupBox2.Name = "GroupBox2"
        GroupBox2.TabStop = False
        ' 
        ' VPFichier
        ' 
        resources.ApplyResources(VPFichier, "VPFichier")
        VPFichier.Name = "VPFichier"
        ' 
        ' VPLastDBRecTZ
        ' 
        resources.ApplyResources(VPLastDBRecTZ, "VPLastDBRecTZ")
        VPLastDBRecTZ.Name = "VPLastDBRecTZ"
        ' 
        ' VPLastDBTS
        ' 
        resources.ApplyResources(VPLastDBTS, "VPLastDBTS")
        VPLastDBTS.Name = "VPLastDBTS"
        ' 
        ' Label6
        ' 
        resources.ApplyResources(Label6, "Label6")
        Label6.Name = "Label6"
        ' 
        ' Label4
        ' 
        resources.ApplyResources(Label4, "Label4")
        Label4.Name = "Label4"
        ' 
        ' Label3
        ' 
        resources.ApplyResources(Label3, "Label3")
        Label3.Name = "Label3"
        ' 
        ' GroupBox1
        ' 
        GroupBox1.BackColor = Color.PeachPuff
        GroupBox1.Controls.Add(VPRepert)
        GroupBox1.Controls.Add(selRep)
        resources.ApplyResources(GroupBox1, "GroupBox1")
        GroupBox1.ForeColor = Color.Green
        GroupBox1.Name = "GroupBox1"
        GroupBox1.TabStop = False
        ' 
        ' VPRepert
        ' 
        resources.ApplyResources(VPRepert, "VPRepert")
        VPRepert.Name = "VPRepert"
        ' 
        ' selRep
        ' 
        selRep.BackColor = Color.FromArgb(CByte(255), CByte(192), CByte(128))
        resources.ApplyResources(selRep, "selRep")
        selRep.Name = "selRep"
        selRep.UseVisualStyleBackColor = False
        ' 
        ' Label12
        ' 
        resources.ApplyResources(Label12, "Label12")
        Label12.Name = "Label12"
        ' 
        ' Setup
        ' 
        Setup.BackColor = Color.NavajoWhite
        Setup.Controls.Add(UTC)
        Setup.Controls.Add(GroupBox6)
        Setup.Controls.Add(Label10)
        Setup.Controls.Add(Label11)
        Setup.Controls.Add(Altitude)
        resources.ApplyResources(Setup, "Setup")
        Setup.ForeColor = Color.Sienna
        Setup.Name = "Setup"
        Setup.TabStop = False
        ' 
        ' UTC
        ' 
        resources.ApplyResources(UTC, "UTC")
        UTC.Name = "UTC"
        UTC.UseVisualStyleBackColor = True
        ' 
        ' GroupBox6
        ' 
        GroupBox6.Controls.Add(GroupBox3)
        GroupBox6.Controls.Add(WL)
        resources.ApplyResources(GroupBox6, "GroupBox6")
        GroupBox6.Name = "GroupBox6"
        GroupBox6.TabStop = False
        ' 
        ' GroupBox3
        ' 
        GroupBox3.BackColor = Color.Bisque
        GroupBox3.Controls.Add(Label9)
        GroupBox3.Controls.Add(Cooling)
        GroupBox3.Controls.Add(Heating)
        GroupBox3.Controls.Add(Label13)
        resources.ApplyResources(GroupBox3, "GroupBox3")
        GroupBox3.Name = "GroupBox3"
        GroupBox3.TabStop = False
        ' 
        ' Label9
        ' 
        Label9.BackColor = Color.PeachPuff
        Label9.Cursor = Cursors.Default
        resources.ApplyResources(Label9, "Label9")
        Label9.ForeColor = Color.Green
        Label9.Name = "Label9"
        ' 
        ' Cooling
        ' 
        resources.ApplyResources(Cooling, "Cooling")
        Cooling.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Cooling.Minimum = New Decimal(New Integer() {16, 0, 0, 0})
        Cooling.Name = "Cooling"
        Cooling.Value = New Decimal(New Integer() {25, 0, 0, 0})
        ' 
        ' Heating
        ' 
        resources.ApplyResources(Heating, "Heating")
        Heating.Maximum = New Decimal(New Integer() {25, 0, 0, 0})
        Heating.Minimum = New Decimal(New Integer() {12, 0, 0, 0})
        Heating.Name = "Heating"
        Heating.Value = New Decimal(New Integer() {18, 0, 0, 0})
        ' 
        ' Label13
        ' 
        Label13.BackColor = Color.PeachPuff
        Label13.Cursor = Cursors.Default
        resources.ApplyResources(Label13, "Label13")
        Label13.ForeColor = Color.Green
        Label13.Name = "Label13"
        ' 
        ' WL
        ' 
        resources.ApplyResources(WL, "WL")
        WL.Name = "WL"
        WL.UseVisualStyleBackColor = True
        ' 
        ' Label10
        ' 
        Label10.BackColor = Color.PeachPuff
        Label10.Cursor = Cursors.Default
        resources.ApplyResources(Label10, "Label10")
        Label10.ForeColor = Color.Green
        Label10.Name = "Label10"
        ' 
        ' Label11
        ' 
        Label11.BackColor = Color.SandyBrown
        Label11.Cursor = Cursors.Default
        resources.ApplyResources(Label11, "Label11")
        Label11.ForeColor = Color.Green
        Label11.Name = "Label11"
        ' 
        ' Altitude
        ' 
        Altitude.AcceptsReturn = True
        Altitude.BackColor = SystemColors.Window
        Altitude.Cursor = Cursors.IBeam
        resources.ApplyResources(Altitude, "Altitude")
        Altitude.ForeColor = SystemColors.WindowText
        Altitude.Name = "Altitude"
        ' 
        ' Timer3
        ' 
        Timer3.Interval = 5000
        ' 
        ' Timer2
        ' 
        Timer2.Interval = 30000
        ' 
        ' OpenFileDialog1
        ' 
        OpenFileDialog1.FileName = "OpenFileDialog1"
        ' 
        ' NotifyIcon2
        ' 
        resources.ApplyResources(NotifyIcon2, "NotifyIcon2")
        ' 
        ' T1
        ' 
        T1.Interval = 1000
        ' 
        ' formexe
        ' 
        resources.ApplyResources(Me, "$this")
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(gropencours)
        Controls.Add(MenuStrip2)
        Controls.Add(TextBox1)
        Controls.Add(DataBaseLoading)
        Name = "formexe"
        gropencours.ResumeLayout(False)
        gropencours.PerformLayout()
        MenuStrip2.ResumeLayout(False)
        MenuStrip2.PerformLayout()
        DataBaseLoading.ResumeLayout(False)
        DataBaseLoading.PerformLayout()
        GroupVP.ResumeLayout(False)
        GroupVP.PerformLayout()
        CType(StatusLed, System.ComponentModel.ISupportInitialize).EndInit()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        Setup.ResumeLayout(False)
        Setup.PerformLayout()
        GroupBox6.ResumeLayout(False)
        GroupBox6.PerformLayout()
        GroupBox3.ResumeLayout(False)
        CType(Cooling, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Heating, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents NotifyIcon2 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserDialog2 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents MenuStrip2 As System.Windows.Forms.MenuStrip
    Friend WithEvents ChargementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DémarrerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArrêterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuitteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CacherToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AutomatiqueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DonnéesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BaseDeDonnéesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AProposToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Setup As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Cooling As System.Windows.Forms.NumericUpDown
    Public WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Heating As System.Windows.Forms.NumericUpDown
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Altitude As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents DataBaseLoading As System.Windows.Forms.GroupBox
    Friend WithEvents GroupVP As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents VPFichier As System.Windows.Forms.TextBox
    Friend WithEvents VPLastDBRecTZ As System.Windows.Forms.TextBox
    Friend WithEvents VPLastDBTS As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents VPRepert As System.Windows.Forms.TextBox
    Friend WithEvents selRep As System.Windows.Forms.Button
    Friend WithEvents WL As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents gropencours As System.Windows.Forms.GroupBox
    Friend WithEvents label22 As System.Windows.Forms.Label
    Friend WithEvents ARad As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Auv As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents APluJ As System.Windows.Forms.TextBox
    Friend WithEvents label20 As System.Windows.Forms.Label
    Friend WithEvents APlu As System.Windows.Forms.TextBox
    Friend WithEvents label21 As System.Windows.Forms.Label
    Friend WithEvents ABaro As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents AGust As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents AWind As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AHum As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ATemp As System.Windows.Forms.TextBox
    Friend WithEvents ADir As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LogsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VisualiseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EffaceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents StatusLed As System.Windows.Forms.PictureBox
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents LogEF As System.Windows.Forms.CheckBox
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents UTC As CheckBox
    Public WithEvents ToolTip1 As ToolTip
    Friend WithEvents LangueToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FrançaisToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AnglaisToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EspagnolToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents T1 As Timer
End Class
