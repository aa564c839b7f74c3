<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParamDB
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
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
        Me.NomSource = New System.Windows.Forms.Panel()
        Me.ListDSN = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.OK = New System.Windows.Forms.Button()
        Me.Annule = New System.Windows.Forms.Button()
        Me.Quitte = New System.Windows.Forms.Button()
        Me.DataBaseParam.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Srv.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.NomSource.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataBaseParam
        '
        Me.DataBaseParam.BackColor = System.Drawing.Color.NavajoWhite
        Me.DataBaseParam.Controls.Add(Me.GroupBox1)
        Me.DataBaseParam.Controls.Add(Me.Srv)
        Me.DataBaseParam.Controls.Add(Me.NomSource)
        Me.DataBaseParam.Controls.Add(Me.RadioButton2)
        Me.DataBaseParam.Controls.Add(Me.RadioButton1)
        Me.DataBaseParam.Location = New System.Drawing.Point(3, 2)
        Me.DataBaseParam.Name = "DataBaseParam"
        Me.DataBaseParam.Size = New System.Drawing.Size(508, 311)
        Me.DataBaseParam.TabIndex = 41
        Me.DataBaseParam.TabStop = False
        Me.DataBaseParam.Text = "Base de données"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Peru
        Me.GroupBox1.Controls.Add(Me.table)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 253)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(328, 49)
        Me.GroupBox1.TabIndex = 46
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Table"
        '
        'table
        '
        Me.table.AcceptsReturn = True
        Me.table.BackColor = System.Drawing.SystemColors.Window
        Me.table.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.table.ForeColor = System.Drawing.SystemColors.WindowText
        Me.table.Location = New System.Drawing.Point(119, 21)
        Me.table.MaxLength = 0
        Me.table.Name = "table"
        Me.table.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.table.Size = New System.Drawing.Size(153, 20)
        Me.table.TabIndex = 18
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.PeachPuff
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(100, 17)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Nom de la table"
        '
        'Srv
        '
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
        Me.Srv.Location = New System.Drawing.Point(7, 36)
        Me.Srv.Name = "Srv"
        Me.Srv.Size = New System.Drawing.Size(489, 149)
        Me.Srv.TabIndex = 45
        '
        'pw
        '
        Me.pw.AcceptsReturn = True
        Me.pw.BackColor = System.Drawing.SystemColors.Window
        Me.pw.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.pw.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pw.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.pw.Location = New System.Drawing.Point(117, 116)
        Me.pw.MaxLength = 0
        Me.pw.Name = "pw"
        Me.pw.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.pw.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pw.Size = New System.Drawing.Size(104, 20)
        Me.pw.TabIndex = 7
        '
        '_Label2_2
        '
        Me._Label2_2.BackColor = System.Drawing.Color.PeachPuff
        Me._Label2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label2_2.Location = New System.Drawing.Point(10, 120)
        Me._Label2_2.Name = "_Label2_2"
        Me._Label2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_2.Size = New System.Drawing.Size(101, 17)
        Me._Label2_2.TabIndex = 10
        Me._Label2_2.Text = "Mot de passe"
        '
        'user
        '
        Me.user.AcceptsReturn = True
        Me.user.BackColor = System.Drawing.SystemColors.Window
        Me.user.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.user.ForeColor = System.Drawing.SystemColors.WindowText
        Me.user.Location = New System.Drawing.Point(117, 89)
        Me.user.MaxLength = 0
        Me.user.Name = "user"
        Me.user.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.user.Size = New System.Drawing.Size(104, 20)
        Me.user.TabIndex = 6
        '
        '_Label2_0
        '
        Me._Label2_0.BackColor = System.Drawing.Color.PeachPuff
        Me._Label2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label2_0.Location = New System.Drawing.Point(10, 67)
        Me._Label2_0.Name = "_Label2_0"
        Me._Label2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_0.Size = New System.Drawing.Size(84, 17)
        Me._Label2_0.TabIndex = 8
        Me._Label2_0.Text = "Database"
        '
        'database
        '
        Me.database.AcceptsReturn = True
        Me.database.BackColor = System.Drawing.SystemColors.Window
        Me.database.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.database.ForeColor = System.Drawing.SystemColors.WindowText
        Me.database.Location = New System.Drawing.Point(117, 62)
        Me.database.MaxLength = 0
        Me.database.Name = "database"
        Me.database.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.database.Size = New System.Drawing.Size(104, 20)
        Me.database.TabIndex = 5
        '
        '_Label1_0
        '
        Me._Label1_0.BackColor = System.Drawing.Color.PeachPuff
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_0.Location = New System.Drawing.Point(10, 11)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(44, 17)
        Me._Label1_0.TabIndex = 1
        Me._Label1_0.Text = "Host"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.driver)
        Me.GroupBox6.Location = New System.Drawing.Point(241, 8)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(234, 136)
        Me.GroupBox6.TabIndex = 41
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Pilotes"
        '
        'driver
        '
        Me.driver.FormattingEnabled = True
        Me.driver.Location = New System.Drawing.Point(6, 19)
        Me.driver.Name = "driver"
        Me.driver.Size = New System.Drawing.Size(222, 108)
        Me.driver.TabIndex = 34
        '
        'Port
        '
        Me.Port.AcceptsReturn = True
        Me.Port.BackColor = System.Drawing.SystemColors.Window
        Me.Port.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Port.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Port.Location = New System.Drawing.Point(117, 35)
        Me.Port.MaxLength = 0
        Me.Port.Name = "Port"
        Me.Port.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Port.Size = New System.Drawing.Size(41, 20)
        Me.Port.TabIndex = 4
        '
        '_Label1_1
        '
        Me._Label1_1.BackColor = System.Drawing.Color.PeachPuff
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_1.Location = New System.Drawing.Point(10, 39)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(44, 17)
        Me._Label1_1.TabIndex = 2
        Me._Label1_1.Text = "Port"
        '
        'host
        '
        Me.host.AcceptsReturn = True
        Me.host.BackColor = System.Drawing.SystemColors.Window
        Me.host.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.host.ForeColor = System.Drawing.SystemColors.WindowText
        Me.host.Location = New System.Drawing.Point(117, 8)
        Me.host.MaxLength = 0
        Me.host.Name = "host"
        Me.host.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.host.Size = New System.Drawing.Size(104, 20)
        Me.host.TabIndex = 3
        '
        '_Label2_1
        '
        Me._Label2_1.BackColor = System.Drawing.Color.PeachPuff
        Me._Label2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label2_1.Location = New System.Drawing.Point(10, 95)
        Me._Label2_1.Name = "_Label2_1"
        Me._Label2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_1.Size = New System.Drawing.Size(101, 17)
        Me._Label2_1.TabIndex = 9
        Me._Label2_1.Text = "Utilisateur"
        '
        'NomSource
        '
        Me.NomSource.Controls.Add(Me.ListDSN)
        Me.NomSource.Controls.Add(Me.Label1)
        Me.NomSource.Location = New System.Drawing.Point(7, 209)
        Me.NomSource.Name = "NomSource"
        Me.NomSource.Size = New System.Drawing.Size(489, 38)
        Me.NomSource.TabIndex = 45
        '
        'ListDSN
        '
        Me.ListDSN.FormattingEnabled = True
        Me.ListDSN.Location = New System.Drawing.Point(117, 8)
        Me.ListDSN.Name = "ListDSN"
        Me.ListDSN.Size = New System.Drawing.Size(352, 21)
        Me.ListDSN.TabIndex = 47
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "Nom DSN"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(7, 193)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(48, 17)
        Me.RadioButton2.TabIndex = 44
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "DSN"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(7, 17)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(62, 17)
        Me.RadioButton1.TabIndex = 43
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Serveur"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.SandyBrown
        Me.Button1.Location = New System.Drawing.Point(5, 320)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(95, 24)
        Me.Button1.TabIndex = 42
        Me.Button1.Text = "Test connection"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'OK
        '
        Me.OK.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.OK.Location = New System.Drawing.Point(211, 315)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(70, 28)
        Me.OK.TabIndex = 42
        Me.OK.Text = "OK"
        Me.OK.UseVisualStyleBackColor = False
        '
        'Annule
        '
        Me.Annule.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Annule.Location = New System.Drawing.Point(319, 316)
        Me.Annule.Name = "Annule"
        Me.Annule.Size = New System.Drawing.Size(70, 28)
        Me.Annule.TabIndex = 43
        Me.Annule.Text = "Annule"
        Me.Annule.UseVisualStyleBackColor = False
        '
        'Quitte
        '
        Me.Quitte.BackColor = System.Drawing.Color.Black
        Me.Quitte.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Quitte.Location = New System.Drawing.Point(432, 316)
        Me.Quitte.Name = "Quitte"
        Me.Quitte.Size = New System.Drawing.Size(70, 28)
        Me.Quitte.TabIndex = 44
        Me.Quitte.Text = "Quitte"
        Me.Quitte.UseVisualStyleBackColor = False
        '
        'ParamDB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Linen
        Me.ClientSize = New System.Drawing.Size(516, 354)
        Me.Controls.Add(Me.Quitte)
        Me.Controls.Add(Me.Annule)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.DataBaseParam)
        Me.Name = "ParamDB"
        Me.Text = "Accès à la base de données"
        Me.DataBaseParam.ResumeLayout(False)
        Me.DataBaseParam.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Srv.ResumeLayout(False)
        Me.Srv.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.NomSource.ResumeLayout(False)
        Me.NomSource.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Quitte As System.Windows.Forms.Button
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListDSN As System.Windows.Forms.ComboBox
    Friend WithEvents NomSource As System.Windows.Forms.Panel
End Class
