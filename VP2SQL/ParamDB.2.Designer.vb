<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParamDB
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParamDB))
        Me.Annule = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.OK = New System.Windows.Forms.Button()
        Me.DataBaseParam = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.table = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Srv = New System.Windows.Forms.Panel()
        Me.pw = New System.Windows.Forms.TextBox()
        Me._Label2_2 = New System.Windows.Forms.Label()
        Me.user = New System.Windows.Forms.TextBox()
        Me._Label2_0 = New System.Windows.Forms.Label()
        Me.database = New System.Windows.Forms.TextBox()
        Me._Label1_0 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.driver = New System.Windows.Forms.ListBox()
        Me.Port = New System.Windows.Forms.TextBox()
        Me._Label1_1 = New System.Windows.Forms.Label()
        Me.host = New System.Windows.Forms.TextBox()
        Me._Label2_1 = New System.Windows.Forms.Label()
        Me.DataBaseParam.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Srv.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'Annule
        '
        resources.ApplyResources(Me.Annule, "Annule")
        Me.Annule.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Annule.Name = "Annule"
        Me.Annule.UseVisualStyleBackColor = False
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.BackColor = System.Drawing.Color.SandyBrown
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'OK
        '
        resources.ApplyResources(Me.OK, "OK")
        Me.OK.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.OK.Name = "OK"
        Me.OK.UseVisualStyleBackColor = False
        '
        'DataBaseParam
        '
        resources.ApplyResources(Me.DataBaseParam, "DataBaseParam")
        Me.DataBaseParam.BackColor = System.Drawing.Color.NavajoWhite
        Me.DataBaseParam.Controls.Add(Me.GroupBox1)
        Me.DataBaseParam.Controls.Add(Me.Srv)
        Me.DataBaseParam.Name = "DataBaseParam"
        Me.DataBaseParam.TabStop = False
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.BackColor = System.Drawing.Color.Peru
        Me.GroupBox1.Controls.Add(Me.table)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'table
        '
        Me.table.AcceptsReturn = True
        resources.ApplyResources(Me.table, "table")
        Me.table.BackColor = System.Drawing.SystemColors.Window
        Me.table.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.table.ForeColor = System.Drawing.SystemColors.WindowText
        Me.table.Name = "table"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.PeachPuff
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Name = "Label2"
        '
        'Srv
        '
        resources.ApplyResources(Me.Srv, "Srv")
        Me.Srv.Controls.Add(Me.pw)
        Me.Srv.Controls.Add(Me._Label2_2)
        Me.Srv.Controls.Add(Me.user)
        Me.Srv.Controls.Add(Me._Label2_0)
        Me.Srv.Controls.Add(Me.database)
        Me.Srv.Controls.Add(Me._Label1_0)
        Me.Srv.Controls.Add(Me.GroupBox6)
        Me.Srv.Controls.Add(Me.Port)
        Me.Srv.Controls.Add(Me._Label1_1)
        Me.Srv.Controls.Add(Me.host)
        Me.Srv.Controls.Add(Me._Label2_1)
        Me.Srv.Name = "Srv"
        '
        'pw
        '
        Me.pw.AcceptsReturn = True
        resources.ApplyResources(Me.pw, "pw")
        Me.pw.BackColor = System.Drawing.SystemColors.Window
        Me.pw.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.pw.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pw.Name = "pw"
        '
        '_Label2_2
        '
        resources.ApplyResources(Me._Label2_2, "_Label2_2")
        Me._Label2_2.BackColor = System.Drawing.Color.PeachPuff
        Me._Label2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label2_2.Name = "_Label2_2"
        '
        'user
        '
        Me.user.AcceptsReturn = True
        resources.ApplyResources(Me.user, "user")
        Me.user.BackColor = System.Drawing.SystemColors.Window
        Me.user.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.user.ForeColor = System.Drawing.SystemColors.WindowText
        Me.user.Name = "user"
        '
        '_Label2_0
        '
        resources.ApplyResources(Me._Label2_0, "_Label2_0")
        Me._Label2_0.BackColor = System.Drawing.Color.PeachPuff
        Me._Label2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label2_0.Name = "_Label2_0"
        '
        'database
        '
        Me.database.AcceptsReturn = True
        resources.ApplyResources(Me.database, "database")
        Me.database.BackColor = System.Drawing.SystemColors.Window
        Me.database.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.database.ForeColor = System.Drawing.SystemColors.WindowText
        Me.database.Name = "database"
        '
        '_Label1_0
        '
        resources.ApplyResources(Me._Label1_0, "_Label1_0")
        Me._Label1_0.BackColor = System.Drawing.Color.PeachPuff
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_0.Name = "_Label1_0"
        '
        'GroupBox6
        '
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Controls.Add(Me.driver)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'driver
        '
        resources.ApplyResources(Me.driver, "driver")
        Me.driver.FormattingEnabled = True
        Me.driver.Name = "driver"
        '
        'Port
        '
        Me.Port.AcceptsReturn = True
        resources.ApplyResources(Me.Port, "Port")
        Me.Port.BackColor = System.Drawing.SystemColors.Window
        Me.Port.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Port.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Port.Name = "Port"
        '
        '_Label1_1
        '
        resources.ApplyResources(Me._Label1_1, "_Label1_1")
        Me._Label1_1.BackColor = System.Drawing.Color.PeachPuff
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_1.Name = "_Label1_1"
        '
        'host
        '
        Me.host.AcceptsReturn = True
        resources.ApplyResources(Me.host, "host")
        Me.host.BackColor = System.Drawing.SystemColors.Window
        Me.host.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.host.ForeColor = System.Drawing.SystemColors.WindowText
        Me.host.Name = "host"
        '
        '_Label2_1
        '
        resources.ApplyResources(Me._Label2_1, "_Label2_1")
        Me._Label2_1.BackColor = System.Drawing.Color.PeachPuff
        Me._Label2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label2_1.Name = "_Label2_1"
        '
        'ParamDB
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Annule)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.DataBaseParam)
        Me.Name = "ParamDB"
        Me.DataBaseParam.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Srv.ResumeLayout(False)
        Me.Srv.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataBaseParam As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents driver As System.Windows.Forms.ListBox
    Public WithEvents _Label2_0 As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Label2_1 As System.Windows.Forms.Label
    Public WithEvents host As System.Windows.Forms.TextBox
    Public WithEvents Port As System.Windows.Forms.TextBox
    Public WithEvents database As System.Windows.Forms.TextBox
    Public WithEvents user As System.Windows.Forms.TextBox
    Public WithEvents _Label2_2 As System.Windows.Forms.Label
    Public WithEvents pw As System.Windows.Forms.TextBox
    Public WithEvents table As System.Windows.Forms.TextBox
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Annule As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Srv As System.Windows.Forms.Panel
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
