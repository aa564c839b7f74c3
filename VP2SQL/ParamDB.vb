' Sets up the database connection, offering either a named ODBC data source (RadioButton2 checked)
' or a direct server described by host, port, driver, user, password, database and table. On load,
' DSN and drivers fill the two pick lists, then Lit_DB restores saved settings from the METEO_DB
' file into the controls. valide_entree copies the controls into the shared DB.db object.
' Test_Connection opens and then closes a real connection with those values. OK_Click persists
' them through Ecrit_DB only when that test succeeds.
Imports System.Data
Imports System.Data.DataTable
Imports System.Data.Odbc
Imports System.net
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Public Class ParamDB

    Public ListDrvDSN(20) As String
    Private Declare Function SQLDataSources Lib "ODBC32.DLL" (ByVal henv As Integer, ByVal fDirection As Short, _
    ByVal szDSN As String, ByVal cbDSNMax As Short, ByRef pcbDSN As Short, _
    ByVal szDescription As String, ByVal cbDescriptionMax As Short, _
    ByRef pcbDescription As Short) As Short
    Private Declare Function SQLAllocEnv Lib "ODBC32.DLL" (ByRef env As Integer) As Short
    Private Declare Function SQLFreeEnv Lib "ODBC32.DLL" (ByVal env As Integer) As Short
    Private Const SQL_SUCCESS = 0
    Private Const SQL_FETCH_NEXT = 1


    ''' <summary>
    ''' Returns False at the first missing field after showing a message. DSN mode needs only a
    ''' selected DSN, while server mode needs host, port, table, user, driver and database; the
    ''' password may be empty. An empty selection is detected by SelectedItem.ToString throwing.
    ''' </summary>
    Private Function valide_entree() As Boolean
        Dim reponse As MsgBoxResult
        valide_entree = False
        If RadioButton2.Checked Then
            Try
                Dim er As String = ListDSN.SelectedItem.ToString
            Catch ex As Exception
                reponse = MsgBox("Aucun DSN sélectionné", MsgBoxStyle.Critical, "Erreur")
                Exit Function
            End Try

        Else
            If host.Text = "" Then
                reponse = MsgBox("Aucun host sélectionné", MsgBoxStyle.Critical, "Erreur")
                Exit Function
            End If

            If Port.Text = "" Then
                reponse = MsgBox("Aucun port sélectionné", MsgBoxStyle.Critical, "Erreur")
                Exit Function
            End If

            If table.Text = "" Then
                reponse = MsgBox("Aucune table sélectionnée", MsgBoxStyle.Critical, "Erreur")
                Exit Function
            End If

            If user.Text = "" Then
                reponse = MsgBox("Aucun utilisateur sélectionné", MsgBoxStyle.Critical, "Erreur")
                Exit Function
            End If
            Try
                Dim d As String = driver.SelectedItem.ToString
            Catch ex As Exception
                reponse = MsgBox("Aucun pilote sélectionné", MsgBoxStyle.Critical, "Erreur")
                Exit Function
            End Try

            If database.Text = "" Then
                reponse = MsgBox("Aucune base de données sélectionnée", MsgBoxStyle.Critical, "Erreur")
                Exit Function
            End If

        End If


        'tout est ok
        DB.db.I_host = host.Text
        DB.db.I_port = Port.Text
        DB.db.I_user = user.Text
        Try
            DB.db.I_drv = driver.SelectedItem.ToString
        Catch ex As Exception
            'pas sélectionné mais pas bloquant (on est en accès par DSN)
        End Try

        DB.db.I_pw = pw.Text
        DB.db.I_db = database.Text
        DB.db.I_table = table.Text
        DB.db.I_type_acces = RadioButton2.Checked
        ' The DSN is copied only in DSN mode, so in server mode I_DSN keeps whatever value it
        ' already held and is saved as such.
        If DB.db.I_type_acces Then
            Try
                DB.db.I_DSN = ListDSN.SelectedItem.ToString
            Catch ex As Exception
                'pas sélectionné mais pas bloquant (on est en mode serveur direct)
            End Try
        End If

        valide_entree = True
    End Function
    ''' <summary>
    ''' valide_entree runs here and again inside Test_Connection; the file is written only after a
    ''' connection actually opened.
    ''' </summary>
    Private Sub OK_Click(sender As Object, e As EventArgs) Handles OK.Click

        If Not valide_entree() Then Exit Sub
        If Test_Connection() Then
            Ecrit_DB()
            Me.Close()
        End If

    End Sub

    Private Sub Ecrit_DB()

        ' Writes ten lines in the exact order Lit_DB reads them back: version, host, port, driver,
        ' user, protected password, database, table, access mode, DSN. Changing one side means
        ' changing the other.
        FileOpen(1, METEO_DB, OpenMode.Output)
        PrintLine(1, I_VERSION)
        PrintLine(1, DB.db.I_host)
        PrintLine(1, DB.db.I_port)
        PrintLine(1, DB.db.I_drv)
        PrintLine(1, DB.db.I_user)
        ' The password is stored through Protege and restored with Deprotege in Lit_DB.
        PrintLine(1, DB.db.Protege(DB.db.I_pw))
        PrintLine(1, DB.db.I_db)
        PrintLine(1, DB.db.I_table)
        ' The Boolean is written as text and converted back implicitly when Lit_DB assigns it to
        ' I_type_acces.
        PrintLine(1, DB.db.I_type_acces)
        PrintLine(1, DB.db.I_DSN)

        FileClose(1)
    End Sub


    ''' <summary>
    ''' If the file cannot be opened, nothing changes and the controls are not touched. If reading
    ''' fails partway, fields read so far keep their new values, the rest keep old ones, and the
    ''' controls are refreshed anyway.
    ''' </summary>
    Public Sub Lit_DB()
        Dim line As String
        'vérifie si le fichier existe sinon exit
        Try
            FileOpen(1, METEO_DB, OpenMode.Input)
        Catch eb As Exception
            'rien (c’est parfois le cas)
            Exit Sub
        End Try
        Try
            'lit le fichier
            line = LineInput(1)
            DB.db.I_host = LineInput(1)
            DB.db.I_port = LineInput(1)
            DB.db.I_drv = LineInput(1)
            DB.db.I_user = LineInput(1)
            DB.db.I_pw = DB.db.Deprotege(LineInput(1))
            DB.db.I_db = LineInput(1)
            DB.db.I_table = LineInput(1)
            DB.db.I_type_acces = LineInput(1)
            DB.db.I_DSN = LineInput(1)

        Catch r As Exception
            'rien (c’est parfois le cas)
        End Try

        FileClose(1)
        'et, met à jour toutes les valeurs
        host.Text = DB.db.I_host
        Port.Text = DB.db.I_port
        driver.SelectedItem = DB.db.I_drv
        user.Text = DB.db.I_user
        pw.Text = DB.db.I_pw
        database.Text = DB.db.I_db
        table.Text = DB.db.I_table
        ListDSN.SelectedItem = DB.db.I_DSN
        ListDSN.Text = DB.db.I_DSN
        ' Setting Checked raises CheckedChanged only when the value changes, so masque is also
        ' called explicitly to keep the enabled panels right in every case.
        RadioButton2.Checked = DB.db.I_type_acces
        masque(DB.db.I_type_acces)
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged

        DB.db.I_type_acces = RadioButton2.Checked
        masque(RadioButton2.Checked)

    End Sub
    ''' <summary>
    ''' Enables exactly one of the two groups: NomSource for DSN access, Srv for direct server
    ''' access.
    ''' </summary>
    Private Sub masque(haut As Boolean)
        NomSource.Enabled = haut
        Srv.Enabled = Not haut
    End Sub

    Private Sub driver_SelectedIndexChanged(sender As Object, e As EventArgs)
        DB.db.I_drv = driver.SelectedItem.ToString
    End Sub

    ''' <summary>
    ''' ListDrvDSN and ListDSN items are filled together in DSN, so the same index gives the driver
    ''' description of the chosen data source.
    ''' </summary>
    Private Sub ListDSN_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListDSN.SelectedIndexChanged
        DB.db.I_DSN = ListDSN.SelectedItem.ToString
        DB.db.I_drv = ListDrvDSN(ListDSN.SelectedIndex)
    End Sub

    Private Sub Annule_Click(sender As Object, e As EventArgs) Handles Annule.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' True only when Connexion_DB succeeds and the connection state is Open. The connection is
    ''' closed again so the test leaves nothing open.
    ''' </summary>
    Public Function Test_Connection() As Boolean
        Test_Connection = False
        If Not valide_entree() Then Exit Function
        If DB.db.Connexion_DB Then

            If DB.db.db.State = System.Data.ConnectionState.Open Then
                Test_Connection = True
                DB.db.DéConnexion_DB()
            End If
        End If
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim reponse As MsgBoxResult
        If Test_Connection() Then
            reponse = MsgBox("Connection ok", MsgBoxStyle.Information, "OK")
        End If

    End Sub

    ''' <summary>
    ''' Both lists are filled before Lit_DB, so the saved driver and DSN can be matched against
    ''' existing items.
    ''' </summary>
    Private Sub ParamDB_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DSN()
        drivers()
        Lit_DB()
    End Sub

    ''' <summary>
    ''' Removes the tray icon and disconnects, ignoring any error, then End stops the whole
    ''' application rather than just this form.
    ''' </summary>
    Private Sub Quitte_Click(sender As Object, e As EventArgs) Handles Quitte.Click

        Try
            Shell_NotifyIcon(SUPPRIME, IconeT) 'Suppression de l'icone de la systray
            DB.db.DéConnexion_DB()
        Catch ex As Exception

        End Try
        End

    End Sub
    ''' <summary>
    ''' Enumerates the system's ODBC data sources through the native API. Each call fills 1024-space
    ''' buffers that are trimmed to the returned lengths; per ODBC, the description returned for a
    ''' data source is its driver name.
    ''' </summary>
    Public Sub DSN()

        Dim DSN As String
        Dim lenDsn As Short
        Dim DrvDescription As String
        Dim lenDrvDescription As Short
        Dim iDSN As Integer
        Dim sRet As Short
        Dim env As Integer
        If SQLAllocEnv(env) = -1 Then
            Exit Sub
        End If

        Try
            ' sRet starts at 0 (SQL_SUCCESS), so the loop runs at least once and stops on the
            ' first non-success return, which ends the enumeration.
            Do Until sRet <> SQL_SUCCESS
                DSN = Space(1024)
                DrvDescription = Space(1024)
                sRet = SQLDataSources(env, SQL_FETCH_NEXT, DSN, 1024, _
                 lenDsn, DrvDescription, _
                 1024, lenDrvDescription)
                DrvDescription = DrvDescription.Substring(0, lenDrvDescription)
                ' Entries whose name is only blanks are skipped, keeping list positions aligned
                ' with ListDrvDSN.
                If sRet = SQL_SUCCESS AndAlso Not DSN = Space(lenDsn) Then
                    DSN = DSN.Substring(0, lenDsn)
                    ListDSN.Items.Add(DSN)
                    ' Descriptions share the list's 0-based index.
                    ReDim Preserve ListDrvDSN(iDSN)
                    ListDrvDSN(iDSN) = DrvDescription
                    iDSN = iDSN + 1
                End If
            Loop
        Catch ex As Exception
        End Try
        ' The environment handle is freed even when the enumeration threw.
        SQLFreeEnv(env)


    End Sub

    ''' <summary>
    ''' Each value name under the HKLM ODBC Drivers key is an installed driver name and is added to
    ''' the driver list.
    ''' </summary>
    Public Sub drivers()
        Dim regkeydrivers As String = ""
        Dim drivers As IList = Nothing
        'Pour Windows 32bit
        regkeydrivers = "SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers"
        Using cle As RegistryKey = Registry.LocalMachine.OpenSubKey(regkeydrivers)
            drivers = cle.GetValueNames
        End Using

        'On ajoute tous les drivers dans la listbox
        For Each pilote As String In drivers
            Me.driver.Items.Add(pilote)
        Next

        Try
            'Si l'application est 64 bit
            If Environment.[Is64BitProcess] Then
                drivers = Nothing
                regkeydrivers = "SOFTWARE\Wow6432Node\ODBC\ODBCINST.INI\ODBC Drivers"
                'Récup de la liste
                Using cle As RegistryKey = Registry.LocalMachine.OpenSubKey(regkeydrivers)
                    drivers = cle.GetValueNames
                End Using
                For Each pilote As String In drivers
                    Me.driver.Items.Add(pilote)
                Next

            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
