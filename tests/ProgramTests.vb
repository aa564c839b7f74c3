''' <summary>The program as a user starts and drives it: settings, the database dialog, loading, the tray, languages, the log.</summary>
Public Class ProgramTests
    ''' <summary>
    ''' Reads spec as (day, record count) pairs, so Days(29, 3, 30, 3) gives days 29 and 30 three
    ''' records each; Archive.Day(3) puts them at minutes 5, 10 and 15, and a repeated day keeps its
    ''' last count.
    ''' </summary>
    Private Shared Function Days(ParamArray spec As Integer()) As Dictionary(Of Integer, Archive.Rec())
        Dim d As New Dictionary(Of Integer, Archive.Rec())
        For i = 0 To spec.Length - 1 Step 2
            d(spec(i)) = Archive.Day(spec(i + 1))
        Next
        Return d
    End Function

    <Fact>
    Public Sub SettingsAreKeptInTheirFiles()
        Fresh("t_settings")
        OnUiThread(Sub()
                       Dim f = VP2SQL.My.MyProject.Forms.formexe
                       ' Values that differ from what the test later blanks, so the final asserts
                       ' can only pass if Lit_Ini and Lit_DB read them back from the files.
                       f.VPRepert.Text = "/data/wlk" : f.Altitude.Text = "250"
                       f.UTC.Checked = True : f.AutomatiqueToolStripMenuItem.Checked = True
                       DB.Db.TriggerHeat = 15 : DB.Db.TriggerCool = 22
                       f.Sauve_ini()
                       DB.Db.I_host = "dbhost" : DB.Db.I_table = "t_other" : VP2SQL.Module1.I_lang = "es"
                       DB.Db.I_pw = "s3cret"
                       VP2SQL.My.MyProject.Forms.ParamDB.Ecrit_DB()
                       ' The password is set before Ecrit_DB writes METEO_DB, and this checks it
                       ' is not in that file as plain text.
                       Assert.DoesNotContain("s3cret", IO.File.ReadAllText(VP2SQL.Module1.METEO_DB))

                       ' Every saved field is overwritten with another value before reading back,
                       ' so stale in-memory state cannot satisfy the asserts.
                       f.VPRepert.Text = "" : f.Altitude.Text = "" : f.UTC.Checked = False
                       f.AutomatiqueToolStripMenuItem.Checked = False
                       DB.Db.I_host = "" : DB.Db.I_table = "" : VP2SQL.Module1.I_lang = "fr" : DB.Db.I_pw = ""
                       DB.Db.TriggerHeat = 20 : DB.Db.TriggerCool = 25
                       ' Lit_Ini is private and is reached by reflection through CallPrivate.
                       CallPrivate(f, "Lit_Ini")
                       f.Lit_DB()

                       Assert.Equal("/data/wlk", f.VPRepert.Text)
                       Assert.Equal("250", f.Altitude.Text)
                       Assert.True(f.UTC.Checked)
                       Assert.True(f.AutomatiqueToolStripMenuItem.Checked)
                       Assert.Equal(15.0F, DB.Db.TriggerHeat)
                       Assert.Equal(22.0F, DB.Db.TriggerCool)
                       ' The heating and cooling controls must follow the triggers read back, 15
                       ' and 22, not the 20 and 25 set just before.
                       Assert.Equal({15D, 22D}, {f.Heating.Value, f.Cooling.Value})
                       Assert.Equal("s3cret", DB.Db.I_pw)
                       Assert.Equal("dbhost", DB.Db.I_host)
                       Assert.Equal("t_other", DB.Db.I_table)
                       Assert.Equal("es", VP2SQL.Module1.I_lang)
                       ' Reading the language back also checks the matching menu item, here
                       ' Spanish for "es".
                       Assert.True(f.EspagnolToolStripMenuItem.Checked)
                   End Sub)
    End Sub

    <Fact>
    Public Sub DatabaseDialogTestsChecksAndSaves()
        Fresh("t_dialog")
        OnUiThread(Sub()
                       ' Every dialog until answering.Stop is answered OK, and its text is
                       ' collected in Messages.
                       Dim answering = Answer(DialogResult.OK)
                       Dim p = VP2SQL.My.MyProject.Forms.ParamDB
                       p.Show()
                       Application.DoEvents()
                       Assert.Contains("PostgreSQL Unicode", p.driver.Items.Cast(Of String)())
                       p.host.Text = "localhost" : p.Port.Text = "5432" : p.database.Text = "meteo"
                       p.user.Text = "meteo" : p.pw.Text = "meteo" : p.table.Text = ""
                       p.driver.SelectedItem = "PostgreSQL Unicode"

                       ' With the table name empty, OK must show trad_15, keep the dialog open and
                       ' write no METEO_DB.
                       p.OK.PerformClick()
                       Assert.Equal(VP2SQL.Module1.trad_15_fr, Messages.Last())
                       Assert.True(p.Visible)
                       Assert.False(IO.File.Exists(VP2SQL.Module1.METEO_DB))

                       p.table.Text = "t_dialog"
                       ' Button1 tries the connection and reports "Connection ok" before the
                       ' second OK saves.
                       p.Button1.PerformClick()
                       Assert.Equal("Connection ok", Messages.Last())
                       p.OK.PerformClick()
                       answering.Stop()
                       Assert.False(p.Visible)
                       Dim lines = IO.File.ReadAllLines(VP2SQL.Module1.METEO_DB)
                       ' The saved file holds host, port, driver and database at indexes 1 to 4,
                       ' the password at 5 in a form other than its plain text, then user and
                       ' table at 6 and 7.
                       Assert.Equal({"localhost", "5432", "PostgreSQL Unicode", "meteo"}, lines.Skip(1).Take(4))
                       Assert.NotEqual("meteo", lines(5))
                       Assert.Equal({"meteo", "t_dialog"}, lines.Skip(6).Take(2))
                   End Sub)
    End Sub

    <Fact>
    Public Sub LoadingStoresEveryRecordOnceAndRescans()
        Fresh("t_load")
        ' December day 1 and November days 29 and 30, three records each, give 9 records across
        ' two monthly files.
        Archive.Write(Wlk("2026-12.wlk"), Days(1, 3))
        Archive.Write(Wlk("2026-11.wlk"), Days(29, 3, 30, 3))
        OnUiThread(Sub()
                       Dim f = Started()
                       Dim answering = Answer(DialogResult.Yes)
                       f.DémarrerToolStripMenuItem.PerformClick()
                       Assert.Contains("Voulez-vous continuer", Messages.Single())
                       ' Distinct timestamps equal the 9 written records, so each record is stored
                       ' once.
                       Assert.Equal(9L, Scalar("select count(distinct tstamp) from t_load"))
                       Assert.Equal(0L, Scalar("select count(*) from minimaxit_load"))
                       ' The newest record is December 1 at minute 15, the third of Day(3), so the
                       ' last stored stamp is 202612010015.
                       Assert.Equal("202612010015", f.VPLastDBRecTZ.Text)
                       Assert.Equal(Drawing.Color.FromArgb(0, 170, 0), LedColor(f))
                       Assert.True(f.Timer2.Enabled)
                       ' The default record, 50.0 °F and 80 % humidity, gives a dew point of about
                       ' 6.7 °C. The shifted value must equal 1.0 to one decimal place.
                       Assert.Equal(1.0, CDbl(Scalar("select dewpoint - 6.7 + 1 from t_load where recdatetz = 202612010015")), 1)

                       f.ArrêterToolStripMenuItem.PerformClick()
                       ' A stop and a restart read the same archives again, and the count staying
                       ' at 9 shows nothing is inserted twice.
                       f.DémarrerToolStripMenuItem.PerformClick()
                       Assert.Equal(9L, Scalar("select count(*) from t_load"))

                       ' Rewriting December with four records and running one timer pass adds only
                       ' the new minute-20 record, making 10.
                       Archive.Write(Wlk("2026-12.wlk"), Days(1, 4))
                       CallPrivate(f, "Timer2_Tick", f.Timer2, EventArgs.Empty)
                       Assert.Equal(10L, Scalar("select count(*) from t_load"))
                       Assert.Equal("202612010020", f.VPLastDBRecTZ.Text)

                       ' a pass with the database gone is skipped, and the next one catches up
                       Archive.Write(Wlk("2026-12.wlk"), Days(1, 5))
                       ' Port 1 with the connection dropped leaves the database unreachable for
                       ' this pass, yet the timer must stay enabled.
                       DB.Db.I_port = "1" : DB.Db.DéConnexion_DB()
                       CallPrivate(f, "Timer2_Tick", f.Timer2, EventArgs.Empty)
                       Assert.True(f.Timer2.Enabled)
                       DB.Db.I_port = "5432"
                       ' With the port restored, the next pass stores the fifth record written
                       ' earlier, making 11.
                       CallPrivate(f, "Timer2_Tick", f.Timer2, EventArgs.Empty)
                       answering.Stop()
                       Assert.Equal(11L, Scalar("select count(*) from t_load"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub StartNeedsAFolderAndAnAltitude()
        Fresh("t_refuse")
        OnUiThread(Sub()
                       Dim f = Started()
                       Dim answering = Answer(DialogResult.OK)
                       ' An empty folder, then a folder that does not exist with an empty
                       ' altitude, must each be refused. Exactly trad_2 and trad_3 must appear, in
                       ' that order.
                       f.VPRepert.Text = ""
                       f.DémarrerToolStripMenuItem.PerformClick()
                       f.VPRepert.Text = DB.Db.I_RepIni & "x" : f.Altitude.Text = ""
                       f.DémarrerToolStripMenuItem.PerformClick()
                       answering.Stop()
                       Assert.Equal({VP2SQL.Module1.trad_2_fr, VP2SQL.Module1.trad_3_fr}, Messages)
                       Assert.False(VP2SQL.Module1.Running)
                       Assert.True(f.DémarrerToolStripMenuItem.Enabled)
                       Assert.False(f.Timer2.Enabled)
                   End Sub)
    End Sub

    <Fact>
    Public Sub StartStaysStoppedWithoutItsTablesOrTheDatabase()
        Fresh("t_notable")
        OnUiThread(Sub()
                       Dim f = Started()
                       ' Answering No leaves the loader stopped with its timer off.
                       Dim answering = Answer(DialogResult.No)
                       f.DémarrerToolStripMenuItem.PerformClick()
                       Assert.False(VP2SQL.Module1.Running)
                       Assert.False(f.Timer2.Enabled)
                       ' the database out of reach at start-up
                       DB.Db.I_port = "1" : DB.Db.hasrun = False
                       DB.Db.DéConnexion_DB()
                       f.DémarrerToolStripMenuItem.PerformClick()
                       answering.Stop()
                       Assert.False(VP2SQL.Module1.Running)
                       Assert.Contains(Messages, Function(m) m.StartsWith("Connection KO"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub StopTurnsTheLedOrange()
        Fresh("t_stop")
        OnUiThread(Sub()
                       Dim f = Started()
                       StartLoading(f)
                       Assert.False(f.DémarrerToolStripMenuItem.Enabled)
                       f.ArrêterToolStripMenuItem.PerformClick()
                       Assert.False(VP2SQL.Module1.Running)
                       Assert.False(f.Timer2.Enabled)
                       Assert.True(f.DémarrerToolStripMenuItem.Enabled)
                       ' After a stop the LED is orange (255, 140, 0), while a running load shows
                       ' green (0, 170, 0).
                       Assert.Equal(Drawing.Color.FromArgb(255, 140, 0), LedColor(f))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AutomaticStartLoadsMinimised()
        Fresh("t_auto")
        Archive.Write(Wlk("2026-12.wlk"), Days(1, 2))
        OnUiThread(Sub()
                       Dim answering = Answer(DialogResult.Yes)
                       ' An automatic start loads the two records without a menu click and leaves
                       ' the window minimised.
                       Dim f = Started(auto:=True)
                       answering.Stop()
                       Assert.Equal(2L, Scalar("select count(*) from t_auto"))
                       Assert.Equal(FormWindowState.Minimized, f.WindowState)
                       Assert.True(VP2SQL.Module1.Running)
                   End Sub)
    End Sub

    <Fact>
    Public Sub FirstUseSaysSoThenOpensTheDatabaseDialog()
        Fresh("t_first")
        OnUiThread(Sub()
                       Dim answering = Answer(DialogResult.OK)
                       ' On a fresh setup, opening the main window must show only the first-use
                       ' message trad_1.
                       MainWindow()
                       answering.Stop()
                       Assert.Equal(VP2SQL.Module1.trad_1_fr, Messages.Single())
                       ' A second later the dialog opens on the window's own thread.
                       Dim shown = False
                       ' Polls every 50 ms for the database dialog, notes that it appeared and
                       ' closes it, while the loop below waits at most ten Settle calls.
                       Dim closing As New Windows.Forms.Timer With {.Interval = 50}
                       AddHandler closing.Tick, Sub()
                                                    Dim p = VP2SQL.My.MyProject.Forms.ParamDB
                                                    If p.Visible Then shown = True : p.Close()
                                                End Sub
                       closing.Start()
                       For i = 1 To 10
                           If shown Then Exit For
                           Settle()
                       Next
                       closing.Stop()
                       Assert.True(shown)
                   End Sub)
    End Sub

    <Fact>
    Public Sub LanguageSwitchesTextsAndMessagesAndIsKept()
        Fresh("t_lang")
        OnUiThread(Sub()
                       Dim f = Started()
                       f.AnglaisToolStripMenuItem.PerformClick()
                       Assert.Equal("Start", f.DémarrerToolStripMenuItem.Text)
                       Assert.Equal("Settings", f.Setup.Text)
                       Assert.Equal("Cancel", VP2SQL.My.MyProject.Forms.ParamDB.Annule.Text)
                       Assert.Equal(VP2SQL.Module1.trad_2_en, VP2SQL.Module1.trad_2)
                       f.EspagnolToolStripMenuItem.PerformClick()
                       Assert.Equal("Iniciar", f.DémarrerToolStripMenuItem.Text)
                       Assert.Equal("Cancelar", VP2SQL.My.MyProject.Forms.ParamDB.Annule.Text)
                       f.FrançaisToolStripMenuItem.PerformClick()
                       Assert.Equal("Démarrer", f.DémarrerToolStripMenuItem.Text)
                       Assert.Equal(VP2SQL.Module1.trad_2_fr, VP2SQL.Module1.trad_2)
                       ' The test ends in English so that the next main window, opened in a
                       ' separate UI call, can show that the choice was kept.
                       f.AnglaisToolStripMenuItem.PerformClick()
                   End Sub)
        OnUiThread(Sub()
                       Dim f = MainWindow()
                       Assert.True(f.AnglaisToolStripMenuItem.Checked)
                       Assert.Equal("Start", f.DémarrerToolStripMenuItem.Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub LogTellsStartLoadingAndStop()
        Fresh("t_log")
        Archive.Write(Wlk("2026-12.wlk"), Days(1, 2))
        OnUiThread(Sub()
                       Dim f = Started()
                       ' Logging is switched on before the start, so the log holds the start, the
                       ' second record of Days(1, 2) at minute 10, and the stop.
                       f.LogEF.Checked = True
                       StartLoading(f)
                       f.ArrêterToolStripMenuItem.PerformClick()
                   End Sub)
        ' The log is read after the UI call returns, once the stop has been written.
        Dim log = IO.File.ReadAllText(VP2SQL.Module1.METEO_REPERT & "/DATA2SQL.LOG")
        Assert.Contains(VP2SQL.Module1.trad_5_fr, log)
        Assert.Contains(VP2SQL.Module1.trad_11_fr, log)
        Assert.Contains("enreg 202612010010", log)
        Assert.Contains(VP2SQL.Module1.trad_12_fr, log)
    End Sub

    <Fact>
    Public Sub HideGoesToTheTray()
        Fresh("t_tray")
        OnUiThread(Sub()
                       Dim f = Started()
                       f.CacherToolStripMenuItem.PerformClick()
                       ' Settle lets the hide take effect before the window state and the tray
                       ' icon are checked.
                       Settle()
                       Assert.Equal(FormWindowState.Minimized, f.WindowState)
                       Assert.False(f.Visible)
                       Assert.True(f.NotifyIcon2.Visible)
                   End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersion()
        Fresh("t_about")
        OnUiThread(Sub()
                       Dim f = Started()
                       Dim answering = Answer(DialogResult.OK)
                       f.AProposToolStripMenuItem.PerformClick()
                       answering.Stop()
                       Assert.Contains("Version: 3.1.0.1", Messages.Single())
                   End Sub)
    End Sub

    <Fact>
    Public Sub EraseAsksThenDeletesTheLog()
        Fresh("t_erase")
        OnUiThread(Sub()
                       Dim f = Started()
                       Dim log = VP2SQL.Module1.METEO_REPERT & "/DATA2SQL.LOG"
                       ' Cancelling the confirmation must keep the log, and answering OK must
                       ' delete it.
                       Dim answering = Answer(DialogResult.Cancel)
                       f.EffaceToolStripMenuItem.PerformClick()
                       Assert.True(IO.File.Exists(log))
                       answering.Stop()
                       answering = Answer(DialogResult.OK)
                       f.EffaceToolStripMenuItem.PerformClick()
                       Assert.False(IO.File.Exists(log))
                       ' A third click finds no log, and the test only requires that the click
                       ' returns.
                       f.EffaceToolStripMenuItem.PerformClick()
                       answering.Stop()
                   End Sub)
    End Sub
End Class
