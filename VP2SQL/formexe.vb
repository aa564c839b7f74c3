' Main window that loads the station and connection settings at startup and then drives a polling
' cycle. Charge checks the form, saves the settings and starts two timers: Timer2, whose ticks
' call Cherche_Fichier one at a time, and Timer3, whose ticks reconnect the database when it is
' closed. Arret stops both timers and closes the shared reader. Most state lives in DB.db, and the
' form copies its fields in and out; sauve_ini and Lit_Ini write and read the same eight lines in
' the same order. Attente_DB holds its caller in a message loop while it retries the connection
' every five seconds, and the form hides to a tray icon when minimized.
Imports System.Data.OleDb
Imports System.Threading
Imports Microsoft.Win32

Partial Friend Class formexe
    Inherits System.Windows.Forms.Form
    Public MODIFx As Boolean
    Public dbOK As Boolean
    Private _flash As Boolean
    Private X_WL As Boolean
    ''' <summary>
    ''' Last saved state of the WL checkbox. Only Lit_Ini and sauve_ini refresh it from WL.Checked,
    ''' so the trigger handlers follow the saved choice until the next save.
    ''' </summary>
    Private O_WL As Boolean
    Private I_WL As Boolean

    Public selectedfile As String
    Public Chaine As String
    Public chaine1 As String
    Public lastTimestamp As String
    Public Dirv As UInt32
    Public lastTimestampUnix As UInt32
    Public VentI As Int32
    Public NombreLignesTraitees As Integer
    Public numOfRows As Single

    Public icone As System.Drawing.Icon
    Public Shared pluie1 As Boolean
    ''' <summary>
    ''' Handshake between Attente_DB and finTime. Attente_DB sets f to True and spins until finTime
    ''' clears it. finTime leaves the result of the reconnect attempt in connectErr, where True
    ''' means TraitConnect succeeded.
    ''' </summary>
    Shared f As Boolean
    Shared connectErr As Boolean
    Dim l As Boolean

    Public Pluie_Tot As Single

    Public maxTS As ULong
    ''' <summary>
    ''' Retry timer created anew on each Attente_DB call. It is one-shot, fires after 5 s and is
    ''' handled by finTime.
    ''' </summary>
    Public DBwait As Timers.Timer

    Public Shared LogDet As Boolean
    ''' <summary>
    ''' Set by Lit_Ini when the settings file cannot be opened. formexe_Load then schedules the
    ''' database settings dialog through tx1.
    ''' </summary>
    Public app_init As Boolean = False
    Public WithEvents tx1 As Timers.Timer

    Private contextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents menuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents menuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents menuItem3 As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Reads file number 1 in the order sauve_ini writes it: version (discarded), watched
    ''' directory, auto start, altitude, WL flag, last-stop marker, then the heating and cooling
    ''' triggers. If the open fails, the form stays unfilled and app_init is raised. If a read fails
    ''' midway, the values already read are kept and only the two triggers fall back to 20 and 25.
    ''' </summary>
    Private Sub Lit_Ini()
        Try   'vérif si un fichier paramétres existent sinon demande les paramétres
            FileOpen(1, METEO_INI, OpenMode.Input)

        Catch ex As Exception
            Dim result As MsgBoxResult = MsgBox("Il s'agit de la première utilisation de ce programme," & Chr(13) & _
                                                "Vous devez entrer les paramètres de connexion à la base de données", MsgBoxStyle.Critical, "Initialisation")
            app_init = True
            Exit Sub
        End Try

        Try
            Dim VersionINI As Object
            VersionINI = LineInput(1)
            DB.db.I_RepIni = LineInput(1)      ' repertoire surveillé
            I_auto = LineInput(1)           ' lancement automatique
            DB.db.Altitude = LineInput(1)      ' altitude de la station
            I_WL = LineInput(1)             ' Windlink
            DB.db.I_Out = LineInput(1)         ' passe à true à l'arrêt du programme (marqueur du dernier arrêt)
            DB.db.TriggerHeat = LineInput(1)   ' Temperature de chauffage
            DB.db.TriggerCool = LineInput(1)   ' Temperature de refroidissement
            FileClose(1)

        Catch ex As Exception
            DB.db.TriggerHeat = 20
            DB.db.TriggerCool = 25
            FileClose(1)
        End Try
        VPRepert.Text = DB.db.I_RepIni
        Altitude.Text = DB.db.Altitude
        ' WLLoad runs with the flag read from the file. When the flag is on, both triggers are
        ' overwritten with F2C(65) whatever the file held.
        WLLoad(I_WL)
        WL.Checked = I_WL
        ' The form always starts stopped. IsRunning(False) enables the setup controls and returns
        ' False for DB.db.running.
        DB.db.running = IsRunning(False)
        If I_auto = True Then
            Me.AutomatiqueToolStripMenuItem.CheckState = CheckState.Checked
        Else
            Me.AutomatiqueToolStripMenuItem.CheckState = CheckState.Unchecked
        End If
    End Sub

    ''' <summary>
    ''' Switches the menus between the running and stopped states and returns its argument, so
    ''' callers set DB.db.running and the menus in one statement.
    ''' </summary>
    Public Function IsRunning(xrunning As Boolean) As Boolean
        If xrunning Then
            Me.Setup.Enabled = False
            Me.DémarrerToolStripMenuItem.Enabled = False
            Me.QuitteToolStripMenuItem.Enabled = False
            Me.ArrêterToolStripMenuItem.Enabled = True
        Else
            Me.Setup.Enabled = True
            Me.DémarrerToolStripMenuItem.Enabled = True
            Me.QuitteToolStripMenuItem.Enabled = True
            Me.ArrêterToolStripMenuItem.Enabled = False
        End If

        Return xrunning
    End Function

    ''' <summary>
    ''' Starts loading. If the directory or the altitude is empty, it shows an error and returns
    ''' without starting anything. Otherwise it stores the altitude and triggers, saves the settings
    ''' and starts the timers.
    ''' </summary>
    Private Sub Charge()
        Dim result As MsgBoxResult
        If DB.db.I_RepIni = "" Then
            result = MsgBox("Répertoire non renseigné", MsgBoxStyle.Critical, "Erreur")
            Exit Sub
        End If
        If Altitude.Text = "" Then
            result = MsgBox("Altitude non renseignée", MsgBoxStyle.Critical, "Erreur")
            Exit Sub
        End If
        DB.db.Altitude = Altitude.Text
        DB.db.TriggerHeat = Heating.Value()
        DB.db.TriggerCool = Cooling.Value()
        sauve_ini()

        ' While DB.db.running is True, each Timer3 tick checks the connection.
        Timer3.Enabled = True
        Timer3.Start()

        DB.db.running = IsRunning(True)
        StatusLed.Image = My.Resources.led_vert
        ' Timer2 is held off while the first scan runs at once, so no tick can start a second
        ' Cherche_Fichier on top of it.
        Timer2.Enabled = False
        Timer2.Stop()

        Cherche_Fichier()

        Timer2.Enabled = True
        Timer2.Start()

        MaJ_textF()

    End Sub

    Public Sub MaJ_textF()
        VPFichier.Text = LastNomFich
    End Sub

    ''' <summary>
    ''' Shows the last database timestamp both raw and through Ts2DatTZ. DoEvents lets the labels
    ''' repaint while other work keeps the UI thread busy.
    ''' </summary>
    Private Sub MaJ_textB()
        VPLastDBTS.Text = DB.db.LastDBTstamp.ToString
        VPLastDBRecTZ.Text = DB.db.Ts2DatTZ(DB.db.LastDBTstamp).ToString

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Writes the settings in the exact line order Lit_Ini reads them back, so adding or moving a
    ''' line needs the same change in both. The auto-start and WL flags are first taken from the
    ''' form, so the file matches the current controls.
    ''' </summary>
    Sub sauve_ini()

        If Me.AutomatiqueToolStripMenuItem.CheckState = CheckState.Checked Then
            I_auto = True
        Else
            I_auto = False
        End If

        I_WL = WL.Checked
        DB.db.Altitude = Altitude.Text

        Try
            FileOpen(1, METEO_INI, OpenMode.Output)
        Catch ex As Exception
            FileClose(1)
            ' quitte_prog saves again: a second failure only returns, once the user was told.
            Static enEchec As Boolean
            If enEchec Then Exit Sub
            enEchec = True
            Dim result As MsgBoxResult = MsgBox("Enregistrement INI" & Chr(13) & ex.ToString, MsgBoxStyle.Critical, "Erreur")
            DB.db.log("Enregistrement INI" & Chr(13) & ex.ToString)
            quitte_prog()
            Exit Sub
        End Try

        PrintLine(1, I_VERSION)
        PrintLine(1, DB.db.I_RepIni)
        PrintLine(1, I_auto)               ' lancement automatique
        PrintLine(1, DB.db.Altitude)
        PrintLine(1, I_WL)
        PrintLine(1, DB.db.I_Out)
        PrintLine(1, DB.db.TriggerHeat)
        PrintLine(1, DB.db.TriggerCool)

        FileClose(1)
    End Sub

    ''' <summary>
    ''' Reads the connection file: ten lines in fixed order, with the password passed through
    ''' DB.db.Deprotege. A failed open only sets dbOK to False, and this method never sets it True.
    ''' A read failure is swallowed and keeps the fields read so far.
    ''' </summary>
    Public Sub Lit_DB()

        Try
            FileOpen(1, METEO_DB, OpenMode.Input)

        Catch ex As Exception
            FileClose(1)  'si erreur fermeture tous fichiers
            dbOK = False        'base métadonnées inexistante
            Exit Sub
        End Try
        Dim Y_VERSION As String
        Try             '   Lecture info connexion DB
            Y_VERSION = LineInput(1)
            DB.db.I_host = LineInput(1)
            DB.db.I_port = LineInput(1)
            DB.db.I_drv = LineInput(1)
            DB.db.I_user = LineInput(1)
            DB.db.I_pw = DB.db.Deprotege(LineInput(1))
            DB.db.I_db = LineInput(1)
            DB.db.I_table = LineInput(1)
            DB.db.I_type_acces = LineInput(1)
            DB.db.I_DSN = LineInput(1)

        Catch ex As Exception
        End Try


        FileClose(1)

    End Sub

    ''' <summary>
    ''' The order here matters. Settings are read before the connection is tried, and the connection
    ''' is tried before auto start, so DB.db.LastDBTstamp can be seeded from TstampInit.
    ''' </summary>
    Private Sub formexe_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim bValue As Boolean
        Dim tzi As New TIME_ZONE_INFORMATION()
        DB.db.I_Out = False
        Dim Timezone_deca As Short
        GetTimeZoneInformation(tzi)
        ' Bias is in minutes, with UTC = local time + Bias. A UTC+1 zone has Bias -60, which gives
        ' an offset of 1 hour.
        Timezone_deca = (0 - tzi.Bias) / 60
        '**************************************************
        ' Annoncer la liste de modification du TS
        ChargeTSSaving()
        bValue = True
        pluie1 = True              'pas de prémière utilisation car plus de régistre


        drv = ""

        ' *********************************************
        ' Définit la configuration de travail (répertoire, DB, ...)
        Me.AutomatiqueToolStripMenuItem.CheckState = CheckState.Unchecked
        DB.db.Station = "VP2"
        Lit_Ini()
        Lit_DB()

        DB.db.Reprise = True
        DB.db.HS = False

        Try
            ' My.Application.Deployment throws when the program was not network-deployed. The
            ' catch then logs the same banner without a version.
            DB.db.log("Version : " & My.Application.Deployment.CurrentVersion.ToString & "-----------------------------------------" & Chr(13) & Chr(10) & "Lancement VP2SQL le " & Now & Chr(13) & Chr(10) & "-----------------------------------------")
        Catch ex As Exception
            DB.db.log("-----------------------------------------" & Chr(13) & Chr(10) & "Lancement VP2SQL le " & Now & Chr(13) & Chr(10) & "-----------------------------------------")
        End Try

        ' Create a simple shortcut menu
        contextMenu1 = New ContextMenu
        menuItem1 = New MenuItem
        menuItem2 = New MenuItem
        ' Exit is item 0 and Montrer is item 1. MenuItem1_Click and MenuItem2_Click handle them.
        menuItem1.Index = 0
        menuItem1.Text = "E&xit"
        menuItem2.Index = 1
        menuItem2.Text = "&Montrer"
        contextMenu1.MenuItems.AddRange(New MenuItem() {menuItem1})
        contextMenu1.MenuItems.AddRange(New MenuItem() {menuItem2})

        ' Create the NotifyIcon 
        NotifyIcon2.Icon = My.Resources.VP2
        NotifyIcon2.ContextMenu = contextMenu1
        NotifyIcon2.Visible = True
        NotifyIcon2.Text = "Chargement Table Météo"


        StatusLed.Image = My.Resources.led_orange
        Try
            ' Any error in this first connection test is ignored, so the form still opens when the
            ' database is down. The connection is closed again only when TstampInit is not zero.
            If DB.db.db.State = ConnectionState.Closed Then
                DB.db.Connexion_DB()
            End If
            DB.db.TestTS1()
            If DB.db.TstampInit <> 0 Then
                DB.db.LastDBTstamp = DB.db.TstampInit
                DB.db.DéConnexion_DB()
            End If

        Catch ex As Exception

        End Try
        ' Démarre en automatique ?

        If I_auto And Not (DB.db.I_RepIni = "") Then
            Charge()  'démarre chargement
            Me.WindowState = FormWindowState.Minimized

        End If

        NotifyIcon2.Visible = False
        If app_init Then
            ' A one-second timer, marshalled to the form thread by SynchronizingObject, opens the
            ' first-run dialog from a tick after Load has returned rather than from inside Load.
            tx1 = New Timers.Timer
            tx1.SynchronizingObject = Me
            tx1.Enabled = (True)
            tx1.Interval = (1000.0!)
            tx1.Start()
        End If

    End Sub
    ''' <summary>
    ''' Runs once. The timer is stopped and disposed before the modal dialog opens, so it cannot
    ''' fire again while the dialog waits.
    ''' </summary>
    Private Sub TX_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tx1.Elapsed
        tx1.Stop()
        tx1.Dispose()
        My.Forms.ParamDB.ShowDialog()
    End Sub
    ''' <summary>
    ''' Sets I_Out before sauve_ini writes it, which marks a clean stop in the file. It then removes
    ''' the tray icon, closes the connection and exits. Errors along the way are ignored, so the
    ''' exit still happens.
    ''' </summary>
    Public Sub quitte_prog()

        Try
            DB.db.I_Out = True
            Shell_NotifyIcon(SUPPRIME, IconeT)
            DB.db.DéConnexion_DB()
            sauve_ini()

        Catch ex As Exception

        End Try

        System.Windows.Forms.Application.Exit()

    End Sub


    ''' <summary>
    ''' The chosen path goes into DB.db.I_RepIni both here and through VPRepert_TextChanged.
    ''' </summary>
    Private Sub selRep_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles selRep.Click
        FolderBrowserDialog1.Description = "Choisissez votre répertoire"

        If FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            VPRepert.Text = FolderBrowserDialog1.SelectedPath.ToString
            DB.db.I_RepIni = VPRepert.Text

        End If
    End Sub

    ''' <summary>
    ''' On a user close, it logs a stop banner, cancels the close and hides the window. The End
    ''' statement after the If then ends the process for every close reason, without the settings
    ''' save that quitte_prog does.
    ''' </summary>
    Public Sub formexe_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            Try
                DB.db.log("Version : " & My.Application.Deployment.CurrentVersion.ToString & "-----------------------------------------" & Chr(13) & Chr(10) & "Arrêt VP2SQL le " & Now & Chr(13) & Chr(10) & "-----------------------------------------")
            Catch ex As Exception
                DB.db.log("-----------------------------------------" & Chr(13) & Chr(10) & "Arrêt VP2SQL le " & Now & Chr(13) & Chr(10) & "-----------------------------------------")
            End Try

            e.Cancel = True
            Me.Visible = False
            NotifyIcon2.Dispose()
        End If
        End
    End Sub

    '*********************************************
    '   gestion système evenements de l'icone
    '*********************************************

    Private Sub NotifyIcon2_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon2.MouseClick

        If Not Me.Visible Then
            Me.Visible = True
            WindowState = FormWindowState.Normal
        End If
    End Sub

    ''' <summary>
    ''' Each double-click toggles the window between shown and hidden.
    ''' </summary>
    Private Sub NotifyIcon2_DoubleClick(ByVal Sender As Object, ByVal e As EventArgs) Handles NotifyIcon2.DoubleClick
        If Me.Visible Then
            Me.Hide()
        Else
            Me.Show()
        End If

    End Sub

    ''' <summary>
    ''' Minimizing hides the window and shows the tray icon; MenuItem2_Click reverses both.
    ''' </summary>
    Private Sub Formexe_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Select Case Me.WindowState
            Case FormWindowState.Minimized
                Me.Hide()
                NotifyIcon2.Visible = True
        End Select
    End Sub
    ''' <summary>
    ''' Exit from the tray menu ends the process at once with End, with no settings save and no
    ''' disconnect.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuItem1.Click
        End
    End Sub
    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuItem2.Click
        Me.Show()

        NotifyIcon2.Visible = False
        WindowState = FormWindowState.Normal
    End Sub
    Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuItem3.Click

        Me.Hide()

        NotifyIcon2.Visible = True

    End Sub

    Private Sub SetDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        System.Windows.Forms.Form.ActiveForm.ShowDialog()
    End Sub

    Private Sub showHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim hnav = HelpNavigator.TableOfContents
        Help.ShowHelp(Me, "http://meteo.example/aidews2sql.htm", hnav)
    End Sub


    ''' <summary>
    ''' Saves before Charge, so the settings are written even when Charge stops on an empty
    ''' directory or altitude. If Charge succeeds, it saves once more.
    ''' </summary>
    Private Sub DémarrerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DémarrerToolStripMenuItem.Click
        DB.db.log(" " & Chr(13) & Chr(10) & "Démarrage... " & Now.ToString & Chr(13) & Chr(10) & "Logs..... " & Chr(13) & Chr(10))
        DB.db.Altitude = Altitude.Text
        DB.db.TriggerHeat = Heating.Value()
        DB.db.TriggerCool = Cooling.Value()

        sauve_ini()
        Charge()
        MaJ_textF()

    End Sub

    Private Sub ArrêterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArrêterToolStripMenuItem.Click
        Arret()
    End Sub

    ''' <summary>
    ''' Stops the scan timer first, so no Cherche_Fichier starts during shutdown. Then it closes
    ''' binreader and F_S, ignoring errors when they were never opened or are already closed. Always
    ''' returns True.
    ''' </summary>
    Public Function Arret() As Boolean
        DB.db.log(" " & Chr(13) & Chr(10) & _
               "Arrêt chargement...     " & DB.db.LastDBRecdate & " " & Now.ToString & Chr(13) & Chr(10) & _
               "Logs..... " & Chr(13) & Chr(10))

        Timer2.Stop()
        Timer2.Enabled = False
        StatusLed.Image = My.Resources.led_orange
        DB.db.running = IsRunning(False)

        Try
            binreader.Close()
            F_S.Dispose()
        Catch ex As Exception

        End Try

        Timer3.Stop()
        Timer3.Enabled = False
        Return True
    End Function

    Private Sub QuitteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuitteToolStripMenuItem.Click
        quitte_prog()
    End Sub

    Private Sub CacherToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CacherToolStripMenuItem.Click
        Me.WindowState = FormWindowState.Minimized

    End Sub

    Private Sub BaseDeDonnéesToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BaseDeDonnéesToolStripMenuItem.Click
        My.Forms.ParamDB.ShowDialog()
    End Sub

    Private Sub AProposToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AProposToolStripMenuItem.Click
        Dim Msg As String = "Application: " & Chr(13) & Chr(10)
        ' Without a network deployment there is no version to show, and the box still opens.
        Try
            Msg += "Version: " & My.Application.Deployment.CurrentVersion.ToString() & vbCrLf
        Catch ex As Exception

        End Try
        Msg += "Path: " & Application.StartupPath.ToString() & vbCrLf
        Msg += "Company: " & Application.CompanyName & vbCrLf
        Msg += "Product: " & Application.ProductName & vbCrLf
        MessageBox.Show(Msg)

    End Sub

    ''' <summary>
    ''' Closes the shared reader before acting. Then it starts loading when the item reads as
    ''' checked, or saves and stops loading otherwise.
    ''' </summary>
    Private Sub AutomatiqueToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutomatiqueToolStripMenuItem.Click

        Try
            binreader.Close()
            F_S.Dispose()
        Catch ex As Exception

        End Try

        If AutomatiqueToolStripMenuItem.CheckState = CheckState.Checked Then
            I_auto = True
            sauve_ini()
            Charge()
        Else
            I_auto = False
            sauve_ini()
        End If
        If Not I_auto Then
            Arret()
        End If
    End Sub

    ''' <summary>
    ''' With the flag set, both triggers and both controls are fixed at F2C(65) and the controls are
    ''' locked. Clearing the flag unlocks them but leaves the values as they were.
    ''' </summary>
    Private Sub WLLoad(F65 As Boolean)

        If F65 Then
            GroupBox3.Enabled = False
            Heating.Enabled = False
            Cooling.Enabled = False
            Cooling.Value = DB.db.F2C(65)
            Heating.Value = DB.db.F2C(65)
            DB.db.TriggerHeat = DB.db.F2C(65)
            DB.db.TriggerCool = DB.db.F2C(65)
        Else
            GroupBox3.Enabled = True
            Heating.Enabled = True
            Cooling.Enabled = True
        End If
    End Sub
    Private Sub WL_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WL.CheckedChanged
        WLLoad(WL.Checked)
    End Sub

    ''' <summary>
    ''' Ignored while the saved flag I_WL is on, so WL mode keeps the cooling trigger at F2C(65).
    ''' </summary>
    Private Sub Cooling_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cooling.ValueChanged
        If Not I_WL Then
            DB.db.TriggerCool = Cooling.Value()
        End If
    End Sub

    ''' <summary>
    ''' Same rule as Cooling_ValueChanged, applied to the heating trigger.
    ''' </summary>
    Private Sub Heating_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Heating.ValueChanged
        If Not I_WL Then
            DB.db.TriggerHeat = Heating.Value()
        End If
    End Sub

    ''' <summary>
    ''' Copies the fields of DB.db.Old_datarecord to the labels, with the pressure passed through
    ''' DB.db.VN. DoEvents then lets them repaint.
    ''' </summary>
    Private Sub Affiche_Data()
        ABaro.Text = DB.db.VN(DB.db.Old_datarecord.sealevelpressure).ToString
        AGust.Text = DB.db.Old_datarecord.hiWindSpeed.ToString
        AWind.Text = DB.db.Old_datarecord.windSpeed.ToString
        ADir.Text = DB.db.Old_datarecord.windDirection.ToString
        Auv.Text = DB.db.Old_datarecord.UV.ToString
        ARad.Text = DB.db.Old_datarecord.solarRad.ToString
        APlu.Text = DB.db.Old_datarecord.rain.ToString
        APluJ.Text = DB.db.Old_datarecord.rain_daily.ToString
        ATemp.Text = DB.db.Old_datarecord.outsideTemp.ToString
        AHum.Text = DB.db.Old_datarecord.outsideHum.ToString
        VPLastDBTS.Text = DB.db.Old_datarecord.packedTime.ToString
        VPLastDBRecTZ.Text = DB.db.Old_datarecord.recdateTZ.ToString
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub VisualiseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VisualiseToolStripMenuItem.Click
        Dim returnValue As Integer
        ' Opens DATA2SQL.LOG from METEO_REPERT in Notepad, maximized and focused.
        returnValue = Shell("notepad.exe " & METEO_REPERT & "\DATA2SQL.LOG", vbMaximizedFocus)
    End Sub

    Private Sub EffaceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EffaceToolStripMenuItem.Click
        ' Asks for confirmation and sends the file to the Recycle Bin. Cancelling, or a log that
        ' is not there, leaves things as they are.
        Try
            My.Computer.FileSystem.DeleteFile(METEO_REPERT & "\DATA2SQL.LOG", Microsoft.VisualBasic.FileIO.UIOption.AllDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
        Catch ex As OperationCanceledException
        Catch ex As IO.FileNotFoundException
        End Try
    End Sub

    ''' <summary>
    ''' Keeps DB.db.I_RepIni equal to the box, including when Lit_Ini fills it.
    ''' </summary>
    Private Sub VPRepert_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VPRepert.TextChanged
        DB.db.I_RepIni = VPRepert.Text
    End Sub

    ''' <summary>
    ''' Tries to reconnect only when the connection is closed. The LED turns red if it stays closed
    ''' and green if it opens. An open connection leaves the LED as it is.
    ''' </summary>
    Private Sub test_db()
        If DB.db.db.State = ConnectionState.Closed Then
            DB.db.Connexion_DB()
            If DB.db.db.State = ConnectionState.Closed Then
                StatusLed.Image = My.Resources.led_rouge

            Else
                StatusLed.Image = My.Resources.led_vert

            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while loading is stopped.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        If DB.db.running Then
            test_db()
        End If
    End Sub

    ''' <summary>
    ''' Called when database access is lost. It retries every 5 s until TraitConnect succeeds or
    ''' loading is stopped, and returns True on every way out. After 300 tries (300 × 5 s = 1500 s,
    ''' 25 minutes), it asks whether to keep waiting; No kills the process.
    ''' </summary>
    Public Function Attente_DB() As Boolean
        DB.db.log("Perte d'accès DB " & Now.ToString & " " & DB.db.DataRecord.recdateTZ.ToString)
        DBwait = New Timers.Timer
        AddHandler DBwait.Elapsed, AddressOf finTime
        DB.db.retry = True

        DBwait.AutoReset = False
        DBwait.Interval = 5000
        Dim iter As Boolean = True
        While iter
            For a As Integer = 1 To (300)
                DBwait.Enabled = True
                If DB.db.running Then
                    f = True
                    DBwait.Start()
                    ' The caller stays here, pumping messages with DoEvents, until finTime clears
                    ' f. Menu clicks such as Arret can run during this wait.
                    While f
                        Application.DoEvents()
                    End While
                    ' connectErr True means the reconnect succeeded.
                    If connectErr Then
                        DB.db.retry = False
                        DBwait.Close()
                        DB.db.log("Accès DB OK" & Now.TimeOfDay.ToString)
                        Return True
                    End If
                Else
                    ' Loading was stopped during the wait, so it gives up without reconnecting.
                    DB.db.retry = False
                    DBwait.Close()
                    DB.db.log("Accès DB KO arrêt manuel du chargement" & Now.TimeOfDay.ToString)
                    Return True
                End If
            Next
            Dim result As MsgBoxResult = MsgBox("Accès à la base de données KO. Attendre ?" & Chr(13), MsgBoxStyle.YesNo, "Attente accès DB")

            If result = MsgBoxResult.Yes Then
                iter = True
            Else
                System.Diagnostics.Process.GetCurrentProcess.Kill()
            End If
            DBwait.Stop()
        End While
        DB.db.retry = False
        Return True
    End Function

    Private Sub finLed(ByVal sender As Object, ByVal e As System.EventArgs)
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
    ''' Elapsed handler for DBwait. It makes one reconnect attempt through DB.db.TraitConnect and
    ''' stores the result in connectErr. It then clears f to release the wait loop in Attente_DB.
    ''' </summary>
    Private Sub finTime(ByVal sender As Object, ByVal e As System.EventArgs)
        DBwait.Stop()
        If DB.db.TraitConnect() Then
            connectErr = True
        Else
            connectErr = False
        End If
        f = False
    End Sub

    Private Sub LogEF_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LogEF.CheckedChanged
        ' Copies the checkbox into the Shared LogDet flag.
        If LogEF.CheckState = CheckState.Checked Then
            LogDet = True
        Else
            LogDet = False
        End If
    End Sub
    ''' <summary>
    ''' Each tick disables the timer, runs one scan and re-arms only while DB.db.running is True.
    ''' Scans therefore never overlap, and an Arret during a scan leaves the timer off.
    ''' </summary>
    Private Sub Timer2_Tick(sender As System.Object, e As System.EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False
        Timer2.Stop()
        Cherche_Fichier()
        If DB.db.running Then
            Timer2.Enabled = True
            Timer2.Start()
        End If
    End Sub

    Private Sub LogsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles LogsToolStripMenuItem.Click

    End Sub
End Class
