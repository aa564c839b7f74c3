' Form code that gathers database connection settings (host, port, ODBC driver, user, password,
' database, table), checks them, tests a connection and saves them to a settings file. On load,
' driver names are read from the registry into the driver list, and then the saved file is read
' back into the shared DB.Db fields and the controls. OK validates the fields, and Test_Connection
' validates them again, copying them into DB.Db. It then opens and closes a connection, and only
' on success writes the file and closes the form. The DB.Db shared fields carry the state between
' the form, the file and the connection test.
Imports System.Runtime.InteropServices
Imports System.Collections
Imports DB
Imports Microsoft.Win32

Public Class ParamDB
    Public ListDrvDSN(20) As String
    Private Const SQL_SUCCESS = 0
    Private Const SQL_FETCH_NEXT = 1
    Private Declare Function SQLDataSources Lib "OdbC32.DLL" Alias "SQLDataSources" (ByVal henv As Integer, ByVal fDirection As Short, ByVal szDSN As String, ByVal cbDSNMax As Short, ByRef pcbDSN As Short, ByVal szDescription As String, ByVal cbDescriptionMax As Short, ByRef pcbDescription As Short) As Short
    Private Declare Function SQLAllocEnv Lib "OdbC32.DLL" (ByRef env As Integer) As Short

    '----------------------------------------------------------------------------------
    ' Verification que l'on peut lancer la connexion
    '
    '----------------------------------------------------------------------------------
    Private Function Valide_entree() As Boolean
        ' Stays False unless every check passes. The checks run in order (host, port, table, user,
        ' driver, database), so only the first empty field is reported.
        Valide_entree = False

        If host.Text = "" Then
            MsgBox(trad_13, MsgBoxStyle.Critical, trad_err)
        ElseIf Port.Text = "" Then
            MsgBox(trad_14, MsgBoxStyle.Critical, trad_err)
        ElseIf table.Text = "" Then
            MsgBox(trad_15, MsgBoxStyle.Critical, trad_err)
        ElseIf user.Text = "" Then
            MsgBox(trad_16, MsgBoxStyle.Critical, trad_err)
        Else
            Try
                ' With no driver chosen, SelectedItem is Nothing and ToString throws, so the
                ' exception serves as the "no driver selected" check.
                Dim s As String = driver.SelectedItem.ToString()
            Catch ex As Exception
                MsgBox(trad_17, MsgBoxStyle.Critical, trad_err)
                Exit Function
            End Try
            If database.Text = "" Then
                MsgBox(trad_18, MsgBoxStyle.Critical, trad_err)
            Else
                ' Values reach the shared DB.Db fields only after all checks pass; Connexion_DB
                ' and Ecrit_DB read them from there.
                DB.Db.I_host = host.Text
                DB.Db.I_port = Port.Text
                DB.Db.I_user = user.Text
                Try
                    DB.Db.I_drv = driver.SelectedItem.ToString
                Catch ex As Exception
                End Try
                DB.Db.I_pw = pw.Text
                DB.Db.I_db = database.Text
                DB.Db.I_table = table.Text
                ' Always False on this path, so Lit_DB later calls Masque(False), which leaves Srv
                ' enabled.
                DB.Db.I_type_acces = False
                Valide_entree = True
            End If
        End If
    End Function

    Private Sub OK_Click(sender As Object, e As EventArgs) Handles OK.Click

        ' Valide les données
        '--------------------
        If Valide_entree() = False Then
            Exit Sub
        End If

        ' The settings file is written only when a real connection could be opened.
        If Test_Connection() Then
            Ecrit_DB()
            Me.Close()
        End If
    End Sub

    ' ----------------------------------------------------------------
    '  Ecriture du paramètrage de la base de données dans un fichier
    ' ----------------------------------------------------------------
    Public Sub Ecrit_DB()
        ' Opening for Output replaces the whole file. The line order written here must match the
        ' order Lit_DB reads back, starting with the version line.
        FileOpen(1, METEO_DB, OpenMode.Output)
        PrintLine(1, I_VERSION)
        PrintLine(1, DB.Db.I_host)
        PrintLine(1, DB.Db.I_port)
        PrintLine(1, DB.Db.I_drv)
        PrintLine(1, DB.Db.I_user)
        ' Stored through Protege, and Lit_DB reverses it with Deprotege.
        PrintLine(1, DB.Db.Protege(DB.Db.I_pw))
        PrintLine(1, DB.Db.I_db)
        PrintLine(1, DB.Db.I_table)
        PrintLine(1, DB.Db.I_type_acces)
        PrintLine(1, I_lang)
        FileClose(1)
    End Sub

    '---------------------------------------
    ' Lecture de la base de données
    '---------------------------------------
    Public Sub Lit_DB()
        ' A missing or unopenable file leaves the controls and DB.Db fields unchanged.
        Try
            FileOpen(1, METEO_DB, OpenMode.Input)
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            ' The version line is read and discarded.
            LineInput(1)
            DB.Db.I_host = LineInput(1)
            DB.Db.I_port = LineInput(1)
            DB.Db.I_drv = LineInput(1)
            DB.Db.I_user = LineInput(1)
            DB.Db.I_pw = DB.Db.Deprotege(LineInput(1))
            DB.Db.I_db = LineInput(1)
            DB.Db.I_table = LineInput(1)
            ' PrintLine wrote the Boolean as text ("True" or "False"), which CBool converts back.
            DB.Db.I_type_acces = CBool(LineInput(1))
            I_lang = LineInput(1)
        Catch ex As Exception
            ' un exception se produit lorsque le nombre de colonnes change
        End Try

        ' If the file is shorter, reading stops at the first missing line. Fields already read
        ' keep their new values, the rest keep their previous ones, and the controls are still
        ' filled.
        FileClose(1)
        host.Text = DB.Db.I_host
        Port.Text = DB.Db.I_port
        ' Needs the driver list already filled, which is why the Load handler calls Drivers before
        ' Lit_DB.
        driver.SelectedItem = DB.Db.I_drv

        user.Text = DB.Db.I_user
        pw.Text = DB.Db.I_pw
        database.Text = DB.Db.I_db
        table.Text = DB.Db.I_table
        Masque(DB.Db.I_type_acces)
    End Sub

    '--------------------------------------------------------------------------
    ' Affichage de la soction de sélection du serveur de base de données
    '--------------------------------------------------------------------------
    Private Sub Masque(ByVal haut As Boolean)
        Srv.Enabled = Not haut
    End Sub

    Private Sub Driver_SelectedIndexChanged(sender As Object, e As EventArgs)
        DB.Db.I_drv = driver.SelectedItem.ToString
    End Sub

    Private Sub Annule_Click(sender As Object, e As EventArgs) Handles Annule.Click
        Me.Close()
    End Sub

    Function Test_Connection() As Boolean
        Test_Connection = False
        If Not Valide_entree() Then Exit Function
        'test connexion
        ' --------------
        If DB.Db.Connexion_DB() Then
            ' The connection is only a probe: it must report Open and is closed at once.
            If DB.Db._connection.State = ConnectionState.Open Then
                Test_Connection = True
                DB.Db.DéConnexion_DB()
            End If
        End If
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Test_Connection() Then
            MsgBox("Connection ok", MsgBoxStyle.Information, "OK")
        End If
    End Sub

    Private Sub ParamDB_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Drivers()
        Lit_DB()
    End Sub

    ' ----------------------------------
    ' recuperation de la listed des drivers
    ' ----------------------------------
    Sub Drivers()
        Dim l As IList
        Dim Key As String = ""
        Try
            ' A 64-bit process also reads the Wow6432Node view, which holds the 32-bit driver
            ' list. Any error there, such as a missing key, is ignored.
            If System.Environment.Is64BitProcess Then
                l = Nothing
                Key = "SOFTWARE\Wow6432Node\ODBC\ODBCINST.INI\ODBC Drivers"
                Using cle As RegistryKey = Registry.LocalMachine.OpenSubKey(Key)
                    l = cle.GetValueNames
                End Using
                For Each sKey As String In l
                    driver.Items.Add(sKey)
                Next
            End If
        Catch
        End Try

        ' Drivers from the native registry view are appended afterwards, so a driver registered in
        ' both views appears twice in the list.
        Key = "SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers"
        Using cle As RegistryKey = Registry.LocalMachine.OpenSubKey(Key)
            l = cle.GetValueNames
        End Using

        For Each sKey As String In l
            driver.Items.Add(sKey)
        Next
    End Sub
End Class
