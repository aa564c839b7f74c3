Imports System.Data.Odbc
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: a fresh start of the program (settings files in a folder of their own,
''' the meteo database, the shared state a new process would have), running a job on a thread of
''' its own (the program's forms are default instances, one set per thread), answering message
''' boxes and reading the database.
''' </summary>
Public Module Support
    Public ReadOnly Messages As New List(Of String)

    ''' <summary>Settings and log in a new folder, the meteo database with a table of its own.</summary>
    Public Function Fresh(table As String) As String
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "vp2sql-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(dir, "wlk"))
        VP2SQL.Module1.METEO_REPERT = dir
        VP2SQL.Module1.METEO_COPY = dir & "\VP2SQL.wlk"
        VP2SQL.Module1.METEO_INI = dir & "\VP2SQL.INI"
        VP2SQL.Module1.METEO_DB = dir & "\VP2SQL.DB"
        VP2SQL.Module1.METEO_LOG = dir & "\DATA2SQL.LOG"
        VP2SQL.Module1.I_lang = "fr"
        VP2SQL.Module1.I_auto = False
        VP2SQL.Module1.Running = False
        VP2SQL.Module1.trad()
        DB.Db.I_host = "localhost" : DB.Db.I_port = "5432" : DB.Db.I_drv = "PostgreSQL Unicode"
        DB.Db.I_user = "meteo" : DB.Db.I_pw = "meteo" : DB.Db.I_db = "meteo" : DB.Db.I_table = table
        DB.Db.I_type_acces = False
        DB.Db.I_RepIni = IO.Path.Combine(dir, "wlk")
        DB.Db.Altitude = 100 : DB.Db.TriggerHeat = 18 : DB.Db.TriggerCool = 25
        DB.Db.Old_datarecord = Nothing : DB.Db.DataRecord = Nothing
        DB.Db.TstampInit = 0 : DB.Db.LastDBTstamp = 0 : DB.Db.retry = False : DB.Db.PluieTot = False
        DB.Db.DéConnexion_DB()
        DB.MinMax.CurrentRecord = Nothing
        VP2SQL.formexe.LogDet = False
        Execute("drop table if exists " & table & "; drop table if exists minimaxi" & table)
        Messages.Clear()
        Return dir
    End Function

    ''' <summary>Runs a job on a new thread, as a new start of the program would, and waits for it.</summary>
    Public Sub OnUiThread(job As Action)
        Dim failure As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    job()
                                Catch ex As Exception
                                    failure = ex
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        If Not t.Join(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("job hung")
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>The main window of the current thread, shown (its Load has run).</summary>
    Public Function MainWindow() As VP2SQL.formexe
        Dim f = VP2SQL.My.MyProject.Forms.formexe
        If Not f.Visible Then f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Answers every message box shown on this thread while the returned timer runs, and keeps
    ''' their texts in Messages.
    ''' </summary>
    Public Function Answer(result As DialogResult) As Windows.Forms.Timer
        Dim t As New Windows.Forms.Timer With {.Interval = 20}
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                   If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                       Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                       f.DialogResult = result
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>
    ''' A start of the program with its settings saved (archive folder, altitude 100, the meteo
    ''' database): the main window of this thread is shown, so its Load has read them back.
    ''' </summary>
    Public Function Started(Optional auto As Boolean = False) As VP2SQL.formexe
        Dim f = VP2SQL.My.MyProject.Forms.formexe
        f.VPRepert.Text = DB.Db.I_RepIni
        f.Altitude.Text = "100"
        f.AutomatiqueToolStripMenuItem.Checked = auto
        f.Sauve_ini()
        VP2SQL.My.MyProject.Forms.ParamDB.Ecrit_DB()
        Return MainWindow()
    End Function

    ''' <summary>Chargement > Démarrer, answering Yes when the program asks to create its tables.</summary>
    Public Sub StartLoading(f As VP2SQL.formexe)
        Dim answering = Answer(DialogResult.Yes)
        f.DémarrerToolStripMenuItem.PerformClick()
        answering.Stop()
    End Sub

    ''' <summary>The archive folder of the current start.</summary>
    Public Function Wlk(name As String) As String
        Return IO.Path.Combine(DB.Db.I_RepIni, name)
    End Function

    ''' <summary>Lets the window manager answer (minimise, restore).</summary>
    Public Sub Settle()
        For i = 1 To 20
            Application.DoEvents()
            Thread.Sleep(50)
        Next
    End Sub

    ''' <summary>Calls a private member of the program, as its event wiring does.</summary>
    Public Function CallPrivate(target As Object, name As String, ParamArray args As Object()) As Object
        Dim type = If(TypeOf target Is Type, DirectCast(target, Type), target.GetType())
        Dim m = type.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static)
        Return m.Invoke(If(TypeOf target Is Type, Nothing, target), args)
    End Function

    Private Function Connect() As OdbcConnection
        Dim c As New OdbcConnection("DRIVER={PostgreSQL Unicode};SERVER=localhost;Port=5432;DATABASE=meteo;UID=meteo;PWD=meteo;")
        c.Open()
        Return c
    End Function

    Public Sub Execute(sql As String)
        Using c = Connect(), cmd As New OdbcCommand(sql, c)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Scalar(sql As String) As Object
        Using c = Connect(), cmd As New OdbcCommand(sql, c)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Color of the status LED, which tells the loading state.</summary>
    Public Function LedColor(f As VP2SQL.formexe) As Drawing.Color
        Return DirectCast(f.StatusLed.Image, Drawing.Bitmap).GetPixel(8, 8)
    End Function
End Module
