''' <summary>
''' Reads files from a chosen folder through VP2read and loads their records into a database through
''' DB.Db, with a window, a tray icon and menus to control the loading. Settings are kept in two
''' line-based text files: METEO_INI, which Lit_Ini reads and Sauve_ini writes, and METEO_DB, which
''' Lit_DB reads. All three open file number 1, so only one of these files can be open at a time. On
''' load, when automatic mode is set and a folder is known, Charge saves the settings, checks the
''' database and starts Timer2. Each Timer2 tick scans with VP2read.Cherche_Fichier and rearms the
''' timer while Running holds, until Arret stops the timer and closes the reader. Choosing a
''' language reapplies the resources of this form and of ParamDB, then saves through
''' ParamDB.Ecrit_DB.
''' </summary>
Public Class formexe

    ''' <summary>
    ''' Lit_DB sets dbOK to False when the connection settings file cannot be opened.
    ''' </summary>
    Public MODIFx, dbOK As Boolean
    ''' <summary>
    ''' I_WL is read from the ini file and written by Sauve_ini. WL_CheckedChanged does not update
    ''' it, so the ValueChanged guards below use the value from the last Lit_Ini or Sauve_ini.
    ''' </summary>
    Private _flash, X_WL, O_WL, I_WL As Boolean
    Public selectedfile, Chaine, chaine1, lastTimestamp As String, Dirv As UInteger, lastTimestampUnix As UInteger
    Public VentI, NombreLignesTraitees As Integer
    Public numOfRows As Single
    Public icone As System.Drawing.Icon
    Public Shared pluie1 As Boolean
    Private Shared f, connectErr As Boolean
    ''' <summary>
    ''' Flips on each call to FinLed.
    ''' </summary>
    Dim l As Boolean
    Public Pluie_Tot As Single
    Public maxTS As ULong
    ''' <summary>
    ''' FinTime stops this timer.
    ''' </summary>
    Public DBwait As System.Timers.Timer                                        '19/12/2017 
    ''' <summary>
    ''' Shared, so other classes can read it without holding this form; only the LogEF checkbox sets
    ''' it here.
    ''' </summary>
    Public Shared LogDet As Boolean                                             '11/02/2018
    ''' <summary>
    ''' Created in Formexe_Load only when app_init is set. Because it is declared WithEvents,
    ''' TX_Tick is bound as soon as the field is assigned.
    ''' </summary>
    Public WithEvents Tx1 As System.Timers.Timer                                '06/05/2020
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Dim contextMenu1 As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' Lit_Ini sets this when the ini file cannot be opened, which Formexe_Load treats as a first
    ''' run that needs the database dialog.
    ''' </summary>
    Public app_init As Boolean = False

    ''' <summary>
    ''' Reads the ini file by line position, in the order Sauve_ini writes it. A missing file sets
    ''' app_init and returns before any control is touched. A read error partway through keeps the
    ''' values already read, resets both triggers and still fills the controls.
    ''' </summary>
    Private Sub Lit_Ini()
        Try
            ' File number 1 is shared with Sauve_ini and Lit_DB, so each of them closes it before
            ' another opens it.
            FileOpen(1, METEO_INI, OpenMode.Input)
        Catch e As Exception
            MsgBox(trad_1, vbCritical, trad_19)
            app_init = True
            Exit Sub
        End Try
        Try
            ' The first line holds the I_VERSION string from Sauve_ini and is skipped.
            LineInput(1)
            DB.Db.I_RepIni = LineInput(1)
            I_auto = LineInput(1)
            DB.Db.Altitude = LineInput(1)
            ' I_WL is Boolean, so the text line goes through VB's string-to-Boolean conversion.
            ' The True or False that PrintLine wrote converts back to the same value.
            I_WL = LineInput(1)
            DB.Db.I_Out = LineInput(1)
            DB.Db.TriggerHeat = LineInput(1)
            DB.Db.TriggerCool = LineInput(1)
            I_UTC = LineInput(1)
            FileClose(1)
        Catch e As Exception
            ' Fallback values when any line is missing or does not convert.
            DB.Db.TriggerHeat = 20
            DB.Db.TriggerCool = 25
            FileClose(1)
        End Try
        VPRepert.Text = DB.Db.I_RepIni
        Altitude.Text = CStr(DB.Db.Altitude)
        ' Assigning Value raises Heating_ValueChanged, which copies the value back into
        ' DB.Db.TriggerHeat only when I_WL is False.
        Heating.Value = DB.Db.TriggerHeat
        Cooling.Value = DB.Db.TriggerCool
        ' WLLoad is called directly because setting WL.Checked raises CheckedChanged only when the
        ' value actually changes.
        WLLoad(I_WL)
        WL.Checked = I_WL
        If I_UTC Then
            UTC.CheckState = CheckState.Checked
        Else
            UTC.CheckState = CheckState.Unchecked
        End If
        If I_auto Then
            AutomatiqueToolStripMenuItem.CheckState = CheckState.Checked
        Else
            AutomatiqueToolStripMenuItem.CheckState = CheckState.Unchecked
        End If
    End Sub

    ''' <summary>
    ''' Sets the menus for the running or stopped state and returns its argument, so "Running =
    ''' IsRunning(x)" keeps Running and the menus in step.
    ''' </summary>
    Public Function IsRunning(xrunning As Boolean) As Boolean
        If xrunning Then
            Setup.Enabled = False
            DémarrerToolStripMenuItem.Enabled = False
            QuitteToolStripMenuItem.Enabled = False
            ArrêterToolStripMenuItem.Enabled = True
            Return True
        Else
            Setup.Enabled = True
            DémarrerToolStripMenuItem.Enabled = True
            QuitteToolStripMenuItem.Enabled = True
            ArrêterToolStripMenuItem.Enabled = False
            Return False
        End If
    End Function

    ''' <summary>
    ''' Does nothing but show a message when the folder or the altitude is empty. Otherwise it
    ''' stores the form values, persists them, checks the database, runs one scan at once and starts
    ''' the polling timer. A non-numeric altitude makes CSng throw.
    ''' </summary>
    Private Sub Charge()
        If DB.Db.I_RepIni = "" Then
            MsgBox(trad_2, vbCritical, trad_err)
        ElseIf Altitude.Text = "" Then
            MsgBox(trad_3, vbCritical, trad_err)
        Else
            DB.Db.Altitude = CSng(Altitude.Text)
            DB.Db.TriggerHeat = Convert.ToSingle(Heating.Value)
            DB.Db.TriggerCool = Convert.ToSingle(Cooling.Value)
            Sauve_ini()
            ' Running is set before TestTS1 so that, when the test fails, Arret puts the menus
            ' back in the stopped state.
            Running = IsRunning(True)
            StatusLed.Image = My.Resources.led_vert
            ' Without the database or its tables (the user declined them) there is nowhere to load.
            If Not DB.Db.TestTS1() Then
                Arret()
                Exit Sub
            End If
            ' Timer2 is stopped during the immediate scan so the polling interval is counted from
            ' the end of this scan.
            Timer2.Enabled = False
            Timer2.Stop()
            VP2read.Cherche_Fichier()                                           'recherche immediate
            MaJ_textF()
            Timer2.Enabled = True
            Timer2.Start()
        End If
    End Sub

    Public Sub MaJ_textF()
        VPFichier.Text = VP2read.LastNomFich                                    'MAJ affichage
    End Sub
    Private Sub MaJ_textB()
        VPLastDBTS.Text = DB.Db.LastDBTstamp.ToString
        ' Shows the stored timestamp of the last record converted to a local date.
        VPLastDBRecTZ.Text = DB.Db.TimestampToLocalDate(DB.Db.LastDBTstamp)              ' dernier enregisrement dans la base
        ' DoEvents lets the labels repaint while a long scan keeps the UI thread busy.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Copies the form state into I_UTC, I_auto, I_WL and DB.Db.Altitude before writing, so the file
    ''' reflects the form. Altitude.Text must hold a number or CSng throws.
    ''' </summary>
    Public Sub Sauve_ini()
        If UTC.CheckState = CheckState.Checked Then
            I_UTC = True
        Else
            I_UTC = False
        End If
        If AutomatiqueToolStripMenuItem.CheckState = CheckState.Checked Then
            I_auto = True
        Else
            I_auto = False
        End If
        I_WL = WL.Checked
        DB.Db.Altitude = CSng(Altitude.Text)
        Try
            ' Output mode recreates the file, so every setting must be written back in full below.
            FileOpen(1, METEO_INI, OpenMode.Output)
        Catch e As Exception
            FileClose(1)
            ' Quitte_prog saves again: a second failure only returns, once the user was told.
            Static enEchec As Boolean
            If enEchec Then Exit Sub
            enEchec = True
            MsgBox(trad_4 + vbCr + e.ToString, vbCritical, trad_err)
            DB.Db.Log(trad_4 + vbCr + e.ToString)
            Quitte_prog()
            Exit Sub
        End Try

        ' The line order here must match Lit_Ini, which skips this first line.
        PrintLine(1, I_VERSION)
        PrintLine(1, DB.Db.I_RepIni)
        PrintLine(1, I_auto)
        PrintLine(1, DB.Db.Altitude)
        PrintLine(1, I_WL)
        PrintLine(1, DB.Db.I_Out)
        PrintLine(1, DB.Db.TriggerHeat)
        PrintLine(1, DB.Db.TriggerCool)
        PrintLine(1, I_UTC)
        FileClose(1)
    End Sub
    ''' <summary>
    ''' Reads the database connection settings by line position, skipping the first line. The stored
    ''' password goes through DB.Db.Deprotege before it is kept. A missing file clears dbOK and
    ''' returns without applying a language. A read error keeps the fields read so far and
    ''' continues.
    ''' </summary>
    Public Sub Lit_DB()
        Try
            FileOpen(1, METEO_DB, OpenMode.Input)
        Catch e As Exception
            FileClose(1)
            dbOK = False
            Exit Sub
        End Try
        Try
            LineInput(1)
            DB.Db.I_host = LineInput(1)
            DB.Db.I_port = LineInput(1)
            DB.Db.I_drv = LineInput(1)
            DB.Db.I_user = LineInput(1)
            DB.Db.I_pw = DB.Db.Deprotege(LineInput(1))
            DB.Db.I_db = LineInput(1)
            DB.Db.I_table = LineInput(1)
            DB.Db.I_type_acces = LineInput(1)
            I_lang = LineInput(1)
        Catch e As Exception
        End Try
        FileClose(1)
        ' ChargeLang ends in set_lang, which also calls ParamDB.Ecrit_DB, so reading the settings
        ' writes them back out.
        ChargeLang()
    End Sub

    ''' <summary>
    ''' Takes the year as a string, which VB converts for GetDaylightChanges; a non-numeric string
    ''' throws there. The start and end of summer time land in Jourété and Jourhiver.
    ''' </summary>
    Public Sub HiverEte(annee As String)
        Dim tz As TimeZone = System.TimeZone.CurrentTimeZone
        Dim da As System.Globalization.DaylightTime = tz.GetDaylightChanges(annee)
        Jourété = da.Start
        Jourhiver = da.End
    End Sub
    Private Sub Formexe_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Cleared before anything else; Quitte_prog sets it to True when the program quits.
        DB.Db.I_Out = False                                                         '16/04/2017
        ChargeTSSaving()                                                         'charge les TS sauvegardés
        pluie1 = True                                                            '10/05/2017
        drv = ""
        AutomatiqueToolStripMenuItem.CheckState = CheckState.Unchecked           ' pas de démarrage auto par défaut
        DB.Db.METEO_LOG = METEO_LOG
        ' Fills the trad_ strings first, so the message box in Lit_Ini already has its text.
        ' Lit_DB then calls trad again through set_lang for the saved language.
        trad()
        Try
            Lit_Ini()                                                            'lit le INI
            Lit_DB()
            DB.Db.HS = False
            ' My.Application.Deployment throws when the program was not network-deployed; the
            ' fallback writes the same header without the version.
            Try
                DB.Db.Log("Version : " & My.Application.Deployment.CurrentVersion.ToString & "-----------------------------------------" & vbCrLf & trad_5 & Now & vbCrLf & "-----------------------------------------")
            Catch egx As Exception
                DB.Db.Log("-----------------------------------------" & vbCrLf & trad_5 & Now & vbCrLf & "-----------------------------------------")
            End Try
            contextMenu1 = New System.Windows.Forms.ContextMenu()
            MenuItem1 = New System.Windows.Forms.MenuItem()
            MenuItem2 = New System.Windows.Forms.MenuItem()
            MenuItem1.Index = 0
            MenuItem1.Text = trad_6
            MenuItem2.Index = 1
            MenuItem2.Text = trad_7

            contextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
            contextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2})

            NotifyIcon2.Icon = My.Resources.VP2
            NotifyIcon2.ContextMenu = contextMenu1
            NotifyIcon2.Visible = True
            NotifyIcon2.Text = trad_8
            StatusLed.Image = My.Resources.led_orange
            ' DB.Db can raise RestartLoading to ask the form to stop and restart loading.
            AddHandler DB.Db.RestartLoading, AddressOf RestartLoadingHandler
            ' Automatic start needs both the flag and a folder. Minimizing then triggers
            ' Formexe_Resize, which hides the window.
            If I_auto And Not DB.Db.I_RepIni = "" Then
                Charge()
                Me.WindowState = FormWindowState.Minimized
            End If
            NotifyIcon2.Visible = False
            ' app_init means the ini file was missing. Because SynchronizingObject is set to Me,
            ' Elapsed runs on the UI thread one second later, after the form has finished loading,
            ' and TX_Tick opens ParamDB.
            If app_init Then
                Tx1 = New System.Timers.Timer()
                Tx1.SynchronizingObject = Me
                Tx1.Enabled = True
                Tx1.Interval = 1000
                Tx1.Start()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The timer is stopped and disposed first, so the dialog opens only once.
    ''' </summary>
    Private Sub TX_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tx1.Elapsed
        Tx1.Stop()
        Tx1.Dispose()
        ParamDB.ShowDialog()
    End Sub
    ''' <summary>
    ''' I_Out is set first, before the disconnect. Errors are ignored so that Application.Exit is
    ''' always reached. A failing Sauve_ini calls back into this method, and its Static flag stops a
    ''' second round.
    ''' </summary>
    Public Sub Quitte_prog()
        Try
            DB.Db.I_Out = True                                                         '16/04/2017     deplacé au tout debut 
            Shell_NotifyIcon(SUPPRIME, IconeT)
            DB.Db.DéConnexion_DB()
            Sauve_ini()
        Catch ex As Exception
        End Try
        Application.Exit()
    End Sub
    Private Sub SelRep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles selRep.Click
        FolderBrowserDialog1.Description = trad_9
        If FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            VPRepert.Text = FolderBrowserDialog1.SelectedPath
            DB.Db.I_RepIni = VPRepert.Text
        End If
    End Sub
    ''' <summary>
    ''' A close by the user writes a log banner, then cancels, hides the form and disposes the tray
    ''' icon. End follows for every close reason and ends the process at once, without Quitte_prog's
    ''' disconnect or Sauve_ini.
    ''' </summary>
    Public Sub Formexe_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            Try
                DB.Db.Log("Version : " & My.Application.Deployment.CurrentVersion.ToString & "-----------------------------------------" & vbCrLf & trad_10 & Now & vbCrLf & "-----------------------------------------")
            Catch egx As Exception
                DB.Db.Log("-----------------------------------------" & vbCrLf & trad_10 & Now & vbCrLf & "-----------------------------------------")
            End Try
            e.Cancel = True
            Me.Visible = False
            NotifyIcon2.Dispose()
        End If
        End
    End Sub

    Private Sub NotifyIcon2_MouseClick(ByVal sender As Object, _
           ByVal e As System.Windows.Forms.MouseEventArgs) _
           Handles NotifyIcon2.MouseClick
        If Me.Visible = False Then
            Me.Visible = True                                               ' Démasque l'application
            Me.WindowState = FormWindowState.Normal                         ' remet la fenêtre à 'oe état normal'
        End If

    End Sub

    Private Sub NotifyIcon2_DoubleClick(ByVal Sender As Object, ByVal e As EventArgs) Handles NotifyIcon2.DoubleClick
        If Me.Visible = True Then                                           ' Si l'application est visible bascule 
            Me.Hide()
        Else
            Me.Show()
        End If
    End Sub

    ''' <summary>
    ''' Minimizing sends the program to the tray; MenuItem2 brings the window back.
    ''' </summary>
    Private Sub Formexe_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Select Case Me.WindowState
            Case FormWindowState.Minimized
                Me.Hide()
                NotifyIcon2.Visible = True
            Case FormWindowState.Normal
            Case FormWindowState.Maximized
        End Select
    End Sub
    ''' <summary>
    ''' End stops the process at once, without Quitte_prog's disconnect or settings save.
    ''' </summary>
    Private Sub MenuItem1_Click(sender As Object, e As EventArgs) Handles MenuItem1.Click
        End
    End Sub
    Private Sub MenuItem2_Click(sender As Object, e As EventArgs) Handles MenuItem2.Click
        Me.Show()
        NotifyIcon2.Visible = False
        Me.WindowState = FormWindowState.Normal
    End Sub
    Private Sub MenuItem3_Click(sender As Object, e As EventArgs) Handles MenuItem3.Click
        Me.Hide()
        NotifyIcon2.Visible = True
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if wired elsewhere.
    ''' </summary>
    Private Sub SetDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Form.ActiveForm.ShowDialog()
    End Sub

    Private Sub ShowHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Opens the help at its table of contents.
        Dim hv As HelpNavigator = HelpNavigator.TableOfContents
        Help.ShowHelp(Me, "http://weather-help.example/aidews2sql.htm", hv)
    End Sub

    Private Sub DémarrerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DémarrerToolStripMenuItem.Click
        DB.Db.Log(" " & vbCrLf & trad_11 & Now.ToString + vbCrLf + "Logs..... " + vbCrLf)

        Charge()
        MaJ_textF()
    End Sub

    Private Sub ArrêterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ArrêterToolStripMenuItem.Click
        Running = IsRunning(False)
        Arret()
    End Sub

    ''' <summary>
    ''' Stops polling and releases the reader. Errors from the reader or its stream are ignored,
    ''' because they may not be open. Always returns True.
    ''' </summary>
    Public Function Arret() As Boolean
        DB.Db.Log(" " & vbCrLf & trad_12 & "    " + DB.Db.LastDBRecdate + " " + Now.ToString + vbCrLf + "Logs..... " + vbCrLf)
        Timer2.Stop()
        Timer2.Enabled = False
        Try
            ' Disposing VP2read's own timer stops any polling it runs.
            VP2read.timer2.Dispose()
        Catch
        End Try
        StatusLed.Image = My.Resources.led_orange
        Running = IsRunning(False)
        Try
            VP2read.binreader.Close()                                           '15/01/2019
            VP2read.F_S.Dispose()                                               '31/12/2017
        Catch
        End Try

        Return True
    End Function

    Private Sub QuitteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuitteToolStripMenuItem.Click
        Quitte_prog()
    End Sub

    Private Sub CacherToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CacherToolStripMenuItem.Click
        WindowState = FormWindowState.Minimized
    End Sub

    Private Sub BaseDeDonnéesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BaseDeDonnéesToolStripMenuItem.Click
        ParamDB.ShowDialog()
    End Sub

    Private Sub AProposToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AProposToolStripMenuItem.Click
        Dim appinfo As String
        appinfo = "Application: " + vbCrLf
        ' Without a network deployment there is no version to show, and the box still opens.
        Try
            appinfo = appinfo + "Version: " + My.Application.Deployment.CurrentVersion.ToString + vbCrLf
        Catch ex As Exception

        End Try
        appinfo = appinfo + "Path: " + Application.StartupPath + vbCrLf
        appinfo = appinfo + "Company: " + Application.CompanyName + vbCrLf
        appinfo = appinfo + "Product: " + Application.ProductName + vbCrLf
        MessageBox.Show(appinfo)
    End Sub

    ''' <summary>
    ''' The reader is closed first, so Charge starts from a fresh reader. Each branch saves the flag
    ''' at once; turning automatic mode off also stops loading.
    ''' </summary>
    Private Sub AutomatiqueToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutomatiqueToolStripMenuItem.Click
        Try
            VP2read.binreader.Close()                                           '18/11/2019
        Catch
        End Try

        If AutomatiqueToolStripMenuItem.CheckState = CheckState.Checked Then
            I_auto = True
            Sauve_ini()
            Charge()
        Else
            I_auto = False
            Sauve_ini()
        End If
        If Not I_auto Then
            Arret()
        End If
    End Sub

    ''' <summary>
    ''' When F65 is True, the threshold controls are locked and both triggers take the same value,
    ''' 65 passed through DB.Db.F2C. Setting the controls raises ValueChanged, which writes the
    ''' triggers only when I_WL is False, so the explicit assignments set them either way.
    ''' Unchecking only unlocks the controls and does not restore earlier values.
    ''' </summary>
    Private Sub WLLoad(F65 As Boolean)
        If F65 Then
            GroupBox3.Enabled = False
            Heating.Enabled = False
            Cooling.Enabled = False
            Cooling.Value = DB.Db.F2C(65)                                          '19°
            Heating.Value = DB.Db.F2C(65)                                          '19°
            DB.Db.TriggerHeat = DB.Db.F2C(65)
            DB.Db.TriggerCool = DB.Db.F2C(65)
        Else
            GroupBox3.Enabled = True
            Heating.Enabled = True
            Cooling.Enabled = True
        End If
    End Sub

    Private Sub WL_CheckedChanged(sender As Object, e As EventArgs) Handles WL.CheckedChanged
        WLLoad(WL.Checked)
    End Sub

    Private Sub Cooling_ValueChanged(sender As Object, e As EventArgs) Handles Cooling.ValueChanged
        If Not I_WL Then DB.Db.TriggerCool = Convert.ToSingle(Cooling.Value)
    End Sub

    Private Sub Heating_ValueChanged(sender As Object, e As EventArgs) Handles Heating.ValueChanged
        If Not I_WL Then DB.Db.TriggerHeat = Convert.ToSingle(Heating.Value)
    End Sub

    ''' <summary>
    ''' Copies the last record DB.Db kept (Old_datarecord) into the display labels. Only the
    ''' pressure goes through DB.Db.FormatOneDecimal; the other fields use plain ToString.
    ''' </summary>
    Private Sub Affiche_Data()
        With DB.Db.Old_datarecord
            ABaro.Text = DB.Db.FormatOneDecimal(.sealevelpressure)              'Baro 
            AGust.Text = .hiWindSpeed.ToString                          ' wind gust 10Min
            AWind.Text = .windSpeed.ToString                            'wind speed 
            ADir.Text = .windDirection.ToString                         'Dir
            Auv.Text = .UV.ToString
            ARad.Text = .solarRad.ToString                              'Radiation
            APlu.Text = .rain.ToString
            APluJ.Text = .rain_daily.ToString
            ATemp.Text = .outsideTemp.ToString
            AHum.Text = .outsideHum.ToString
            VPLastDBTS.Text = .packedTime.ToString
            VPLastDBRecTZ.Text = .recdateTZ.ToString
            Application.DoEvents()
        End With
    End Sub

    Private Sub VisualiseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VisualiseToolStripMenuItem.Click
        ' Shell starts Notepad on the log file in METEO_REPERT and does not wait for it to close.
        Shell("notepad.exe " & METEO_REPERT & "\DATA2SQL.LOG", AppWinStyle.MaximizedFocus)
    End Sub

    Private Sub EffaceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EffaceToolStripMenuItem.Click
        ' AllDialogs asks for confirmation and sends the file to the Recycle Bin. Cancelling the
        ' dialog, or a log that is not there, leaves things as they are.
        Try
            My.Computer.FileSystem.DeleteFile(METEO_REPERT & "\DATA2SQL.LOG", FileIO.UIOption.AllDialogs, FileIO.RecycleOption.SendToRecycleBin)
        Catch ex As OperationCanceledException
        Catch ex As IO.FileNotFoundException
        End Try
    End Sub

    ''' <summary>
    ''' Keeps DB.Db.I_RepIni in step with typed edits and with the path Lit_Ini puts in the box.
    ''' </summary>
    Private Sub VPRepert_TextChanged(sender As Object, e As EventArgs) Handles VPRepert.TextChanged
        ' Each keystroke updates DB.Db, so a path typed by hand is used by the next Charge without
        ' pressing selRep.
        DB.Db.I_RepIni = VPRepert.Text
    End Sub

    ''' <summary>
    ''' Ticks the menu item that matches I_lang. An unknown code leaves the ticks as they are but
    ''' still runs set_lang.
    ''' </summary>
    Private Sub ChargeLang()
        If I_lang = "fr" Then
            FrançaisToolStripMenuItem.CheckState = CheckState.Checked
            AnglaisToolStripMenuItem.Checked = False
            EspagnolToolStripMenuItem.Checked = False
        End If
        If I_lang = "en" Then
            FrançaisToolStripMenuItem.CheckState = CheckState.Unchecked
            AnglaisToolStripMenuItem.Checked = True
            EspagnolToolStripMenuItem.Checked = False
        End If
        If I_lang = "es" Then
            FrançaisToolStripMenuItem.Checked = False
            AnglaisToolStripMenuItem.Checked = False
            EspagnolToolStripMenuItem.Checked = True
        End If
        set_lang()
    End Sub
    ''' <summary>
    ''' CheckState was just set to Checked, which is non-zero and counts as True in the If, so the
    ''' branch always runs. Exceptions from set_lang are swallowed.
    ''' </summary>
    Private Sub FrançaisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FrançaisToolStripMenuItem.Click
        FrançaisToolStripMenuItem.Checked = True
        Try
            If FrançaisToolStripMenuItem.CheckState Then
                I_lang = "fr"
                AnglaisToolStripMenuItem.Checked = False
                EspagnolToolStripMenuItem.Checked = False
                set_lang()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub AnglaisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AnglaisToolStripMenuItem.Click
        AnglaisToolStripMenuItem.Checked = True
        Try
            If AnglaisToolStripMenuItem.CheckState Then
                I_lang = "en"
                FrançaisToolStripMenuItem.Checked = False
                EspagnolToolStripMenuItem.Checked = False
                set_lang()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub EspagnolToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EspagnolToolStripMenuItem.Click
        EspagnolToolStripMenuItem.Checked = True
        Try
            If EspagnolToolStripMenuItem.CheckState Then
                I_lang = "es"
                AnglaisToolStripMenuItem.Checked = False
                FrançaisToolStripMenuItem.Checked = False
                set_lang()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Applies the culture's resources to this form and to ParamDB, saves through ParamDB.Ecrit_DB,
    ''' then reloads the trad_ strings for the new language. Always returns True.
    ''' </summary>
    Private Function set_lang() As Boolean
        LangMe(I_lang, Me)
        LangParamDB(I_lang, ParamDB)
        ParamDB.Ecrit_DB()
        trad()
        Return True
    End Function

    ''' <summary>
    ''' Applies each top-level menu item's resources. For each one, it then reapplies every
    ''' drop-down item of all top-level menus. With three top menus, each drop-down item is
    ''' therefore applied three times. Only direct drop-down children are reached.
    ''' </summary>
    Public Sub GetMenus(lang As String, objControl As Control)
        Dim obj As MenuStrip = objControl
        For Each ts As ToolStripItem In obj.Items
            Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(formexe))
            resources.ApplyResources(ts, ts.Name, New System.Globalization.CultureInfo(lang))
            For Each tsm As ToolStripMenuItem In obj.Items

                For i As Integer = 0 To tsm.DropDownItems.Count - 1
                    Dim resources2 As New System.ComponentModel.ComponentResourceManager(GetType(formexe))
                    Console.WriteLine(tsm.DropDownItems(i))
                    resources2.ApplyResources(tsm.DropDownItems(i), tsm.DropDownItems(i).Name, New System.Globalization.CultureInfo(lang))
                Next
            Next
        Next

    End Sub
    ''' <summary>
    ''' Applies formexe's resources, looked up by control Name in the given culture, to each control
    ''' on the form. It descends by hand through GroupBox and Panel containers, down to four levels
    ''' below the top. Controls nested deeper, or inside other container types, keep their text. The
    ''' first exception stops the whole pass without any message.
    ''' </summary>
    Public Sub LangMe(lang As String, form As Object)
        Try
            For Each c As Control In form.Controls
                Console.WriteLine(c.Name)
                Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(formexe))
                resources.ApplyResources(c, c.Name, New System.Globalization.CultureInfo(lang))

                If TypeOf c Is MenuStrip Then
                    GetMenus(lang, c)
                End If
                If TypeOf c Is GroupBox Or TypeOf c Is Panel Then
                    For Each Ctrl As Control In c.Controls
                        resources.ApplyResources(Ctrl, Ctrl.Name, New System.Globalization.CultureInfo(lang))

                        If TypeOf Ctrl Is GroupBox Or TypeOf Ctrl Is Panel Then
                            For Each Ctrl2 As Control In Ctrl.Controls
                                resources.ApplyResources(Ctrl2, Ctrl2.Name, New System.Globalization.CultureInfo(lang))

                                If TypeOf Ctrl2 Is GroupBox Or TypeOf Ctrl2 Is Panel Then
                                    For Each Ctrl3 As Control In Ctrl2.Controls
                                        resources.ApplyResources(Ctrl3, Ctrl3.Name, New System.Globalization.CultureInfo(lang))

                                        If TypeOf Ctrl3 Is GroupBox Or TypeOf Ctrl3 Is Panel Then
                                            For Each Ctrl4 As Control In Ctrl3.Controls
                                                resources.ApplyResources(Ctrl4, Ctrl4.Name, New System.Globalization.CultureInfo(lang))
                                            Next
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same walk as LangMe, but uses ParamDB's resources and has no MenuStrip step.
    ''' </summary>
    Public Sub LangParamDB(lang As String, form As Object)
        Try
            For Each c As Control In form.Controls
                Console.WriteLine(c.Name)
                Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(ParamDB))
                resources.ApplyResources(c, c.Name, New System.Globalization.CultureInfo(lang))

                If TypeOf c Is GroupBox Or TypeOf c Is Panel Then
                    For Each Ctrl As Control In c.Controls
                        resources.ApplyResources(Ctrl, Ctrl.Name, New System.Globalization.CultureInfo(lang))

                        If TypeOf Ctrl Is GroupBox Or TypeOf Ctrl Is Panel Then
                            For Each Ctrl2 As Control In Ctrl.Controls
                                resources.ApplyResources(Ctrl2, Ctrl2.Name, New System.Globalization.CultureInfo(lang))

                                If TypeOf Ctrl2 Is GroupBox Or TypeOf Ctrl2 Is Panel Then
                                    For Each Ctrl3 As Control In Ctrl2.Controls
                                        resources.ApplyResources(Ctrl3, Ctrl3.Name, New System.Globalization.CultureInfo(lang))

                                        If TypeOf Ctrl3 Is GroupBox Or TypeOf Ctrl3 Is Panel Then
                                            For Each Ctrl4 As Control In Ctrl3.Controls
                                                resources.ApplyResources(Ctrl4, Ctrl4.Name, New System.Globalization.CultureInfo(lang))
                                            Next
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Checks only a closed connection: one reconnect attempt, then a red or green LED. An open
    ''' connection leaves the LED unchanged.
    ''' </summary>
    Private Sub Test_db()
        ' test db à partir de l'état existant
        If DB.Db._connection.State = ConnectionState.Closed Then
            DB.Db.Connexion_DB()                                                                                   ' tente une reconnexion

            If DB.Db._connection.State = ConnectionState.Closed Then
                StatusLed.Image = My.Resources.led_rouge
            Else
                StatusLed.Image = My.Resources.led_vert
            End If
        Else

        End If
    End Sub

    Private Sub T1_Tick(sender As Object, e As EventArgs) Handles T1.Tick
    End Sub

    ''' <summary>
    ''' Answers DB.Db.RestartLoading. Arret stops Timer2 again right after it is enabled here, so
    ''' polling resumes only if Charge passes its checks. Me.Show brings the form back if it was
    ''' hidden in the tray.
    ''' </summary>
    Private Sub RestartLoadingHandler()
        Timer2.Enabled = True
        Timer2.Start()
        Running = IsRunning(False)
        Arret()
        Running = IsRunning(True)
        Charge()
        Me.Show()                                           'pour reactiver le traitement avec la barre d'état
    End Sub

    ''' <summary>
    ''' Checks the connection only while loading runs.
    ''' </summary>
    Private Sub Timer3_Tick(sender As Object, e As EventArgs) Handles Timer3.Tick
        If Running Then
            Test_db()

        End If
    End Sub

    ''' <summary>
    ''' Either branch ends with the red LED image; only the l flag alternates between calls.
    ''' </summary>
    Private Sub FinLed(sender As Object, e As EventArgs)
        If l Then
            StatusLed.Refresh()
            StatusLed.Image = My.Resources.led_rouge
        Else
            StatusLed.Refresh()
            StatusLed.Image = My.Resources.led_rouge
        End If
        l = Not l
    End Sub
    ''' <summary>
    ''' Has the EventHandler signature but no Handles clause. It records whether DB.Db.TraitConnect
    ''' holds into connectErr and clears f.
    ''' </summary>
    Private Sub FinTime(sender As Object, e As EventArgs)
        DBwait.Stop()
        If DB.Db.TraitConnect Then
            connectErr = True
        Else
            connectErr = False
        End If
        f = False
    End Sub

    Private Sub LogEF_CheckedChanged(sender As Object, e As EventArgs) Handles LogEF.CheckedChanged
        If LogEF.CheckState = CheckState.Checked Then
            LogDet = True
        Else
            LogDet = False
        End If
    End Sub

    ''' <summary>
    ''' The timer is stopped first, so a scan that outlasts the interval never overlaps the next
    ''' tick.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False
        Timer2.Stop()
        ' With DB.Db.NoADSL set, polling stays stopped. Only Charge, directly or via
        ' RestartLoadingHandler, enables Timer2 again.
        If DB.Db.NoADSL Then Exit Sub
        ' Polling continues only while loading runs. After Arret clears Running, the timer stays
        ' off until Charge starts it again.
        If Running Then
            VP2read.Cherche_Fichier()                                           'recherche immediate
            Timer2.Enabled = True
            Timer2.Start()
        End If
    End Sub

End Class
