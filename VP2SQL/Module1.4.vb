' Holds the program's shared state: file paths under the user's Personal folder, option flags,
' record layouts, Win32 message-pump declarations, a summer-time lookup and the interface strings
' in three languages. All paths are built once, when the module's fields are first initialized, by
' concatenating file names onto METEO_REPERT. trad copies the language set chosen by I_lang into
' the trad_ fields that other code reads, so it has to run after I_lang is set and before those
' strings are used. HeureEte reads the annees table, which must be filled before it is called.
' DoEv lets pending window messages be handled during long work on the calling thread.
Imports System.IO
Imports System.Data.OleDb
Imports DB


Module Module1
    ''' <summary>
    ''' Module fields are initialized in declaration order, so this must stay above the paths that
    ''' concatenate it. For a folder D the settings file becomes D\VP2SQL.INI.
    ''' </summary>
    Public METEO_REPERT As System.String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
    ''' <summary>
    ''' Working copy of the archive being read, in this module's METEO_REPERT.
    ''' </summary>
    Public METEO_COPY As System.String = METEO_REPERT & "\VP2SQL.wlk"
    Public METEO_INI As System.String = METEO_REPERT & "\VP2SQL.INI"
    Public METEO_DB As System.String = METEO_REPERT & "\VP2SQL.DB"
    Public METEO_LOG As System.String = METEO_REPERT & "\DATA2SQL.LOG"
    ''' <summary>
    ''' Indexed by calendar year, 0 to 9999. Column 0 holds the start of that year's summer range
    ''' and column 1 holds its end, both in epoch seconds as read by HeureEte.
    ''' </summary>
    Public annees(9999, 1) As UInteger
    Public Running As Boolean
    Public nb As Short
    Public erreur As Boolean
    Public I_type_acces As Boolean
    Public I_delim As Boolean
    Public I_decim As Boolean
    Public I_UTC As Boolean
    Public texto As String
    Public drv As String
    Private sconnstringString As String
    Public MaxRec As String
    Public RecDate As String
    Public MaxTS As String
    Public RecTS As UInteger
    Public Structure HRec
        Dim unused As UInteger
        Dim Data1 As UInteger
        Dim PAbs As Single
        Dim Vent As Single
        Dim DirV As UInteger
        Dim PlujaR As Single
        Dim TempI As Single
        Dim TempO As Single
        Dim HumI As UInt16
        Dim HumO As UInt16
    End Structure
    ''' <summary>
    ''' Two UInteger values, the same type as the epoch-second bounds stored in annees and taken by
    ''' HeureEte.
    ''' </summary>
    Public Structure TSDates
        Dim TSEte As UInteger
        Dim TSHiver As UInteger
    End Structure

    ''' <summary>
    ''' Blocks the calling thread for the given number of milliseconds. Unlike DoEv, it handles no
    ''' window messages while it waits, so a window on that thread stops responding meanwhile.
    ''' </summary>
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Int32)
    ''' <summary>
    ''' These are flags for PeekMessage's last argument. PM_REMOVE takes the message off the queue,
    ''' PM_NOREMOVE leaves it there, and PM_NOYIELD can be combined with either; DoEv passes
    ''' PM_REMOVE alone.
    ''' </summary>
    Public Const PM_REMOVE As Integer = &H1
    Public Const PM_NOYIELD As Integer = &H2
    Public Const PM_NOREMOVE As Integer = &H0
    ''' <summary>
    ''' A single buffer reused by every DoEv call. VB names are case-insensitive, so msg here is the
    ''' Msg structure declared below.
    ''' </summary>
    Private msg_ As msg
    Public I_Repinit As String
    Public I_auto As Boolean
    ''' <summary>
    ''' Defaults to French. trad reads this value, so it must be changed before trad is called.
    ''' </summary>
    Public I_lang As String = "fr"

    Public Structure POINTAPI
        Dim X As Integer
        Dim Y As Integer
    End Structure
    ''' <summary>
    ''' Mirrors the Win32 MSG record field by field and is passed ByRef, so the native calls fill it
    ''' in place.
    ''' </summary>
    Public Structure Msg
        Dim hWnd As Integer
        Dim MESSAGE As Integer
        Dim wParam As Integer
        Dim lParam As Integer
        Dim time As Integer
        Dim pt As POINTAPI
    End Structure
    ''' <summary>
    ''' The A aliases select the ANSI entry points of these user32 functions.
    ''' </summary>
    Public Declare Function PeekMessage Lib "user32" Alias "PeekMessageA" (ByRef lpMsg As Msg, ByVal hWnd As Integer, ByVal wMsgFilterMin As Integer, ByVal wMsgFilterMax As Integer, ByVal wRemoveMsg As Integer) As Integer
    Public Declare Function TranslateMessage Lib "user32" (ByRef lpMsg As Msg) As Integer
    Public Declare Function DispatchMessage Lib "user32" Alias "DispatchMessageA" (ByRef lpMsg As Msg) As Integer

    ''' <summary>
    ''' Empties the calling thread's message queue and returns as soon as nothing is pending; it
    ''' never waits for new messages. A window handle of 0 with a filter range of 0 to 0 takes every
    ''' message for the thread. Each message is translated, which turns key presses into character
    ''' messages, and then dispatched to its window procedure. Event handlers can therefore run
    ''' inside this call, and module fields may change across it.
    ''' </summary>
    Public Sub DoEv()
        ' Not binds more loosely than =, so the loop runs while PeekMessage returns nonzero, which
        ' means a message was retrieved.
        While Not PeekMessage(msg_, 0, 0, 0, PM_REMOVE) = 0
            TranslateMessage(msg_)
            DispatchMessage(msg_)
        End While

    End Sub

    Public Jourété As DateTime
    Public Jourhiver As DateTime
    ''' <summary>
    ''' Returns 2 when the timestamp falls within the summer range stored in annees for its year,
    ''' and 1 otherwise. The year is taken from the converted date built below.
    ''' </summary>
    Public Function HeureEte(ByVal timestamp As UInteger) As Integer
        Dim h As Integer = 1
        Dim dtDateTime As New DateTime(1970, 1, 1, 0, 0, 0)
        ' The 1970 date has Kind Unspecified, so ToUniversalTime treats it as local time and
        ' shifts it by the machine's UTC offset. date2, and the year used for the lookup, carry
        ' that shift, so a timestamp a few hours from New Year can be looked up under the
        ' neighbouring year.
        dtDateTime = dtDateTime.ToUniversalTime
        Dim date2 As DateTime = dtDateTime.AddSeconds(timestamp)
        ' Both bounds are inclusive. A year whose two columns were never set stays at zero, so it
        ' gives 1 for every timestamp except 0.
        If timestamp >= annees(date2.Year, 0) And timestamp <= annees(date2.Year, 1) Then
            h = 2
        End If
        Return h
    End Function
    Public Sub ChargeTSSaving()
        For annee As Integer = 1998 To 2020
        Next

    End Sub
    ''' <summary>
    ''' These are the strings the interface reads. They stay Nothing until trad runs with a
    ''' recognised I_lang.
    ''' </summary>
    Public trad_1 As String
    Public trad_2 As String
    Public trad_3 As String
    Public trad_err As String
    Public trad_4 As String
    Public trad_5 As String
    Public trad_6 As String
    Public trad_7 As String
    Public trad_8 As String
    Public trad_9 As String
    Public trad_10 As String
    Public trad_11 As String
    Public trad_12 As String
    Public trad_13 As String
    Public trad_14 As String
    Public trad_15 As String
    Public trad_16 As String
    Public trad_17 As String
    Public trad_18 As String
    Public trad_19 As String
    Public trad_20 As String
    Public trad_21 As String
    Public trad_22 As String
    Public trad_23 As String
    Public trad_24 As String

    Public I_VERSION As String = "3.1.0.1"
    ''' <summary>
    ''' vbCr inserts a carriage return, which serves as the line break in the multi-line messages.
    ''' </summary>
    Public trad_1_fr As String = "Il s'agit de la première utilisation de ce programme," & vbCr & "Vous devez entrer les paramètres de connexion à la base de données"
    Public trad_2_fr As String = "Répertoire non renseigné"
    Public trad_3_fr As String = "Altitude non renseignée"
    Public trad_err_fr As String = "Erreur"
    Public trad_4_fr As String = "Enregistrement du fichier INI"
    Public trad_5_fr As String = "Lancement VP2SQL le "
    Public trad_6_fr As String = "E&xit"
    Public trad_7_fr As String = "&Montrer"
    Public trad_8_fr As String = "Chargement Table Météo"
    Public trad_9_fr As String = "Choisissez votre répertoire"
    Public trad_10_fr As String = "Arrêt VP2SQL le "
    Public trad_11_fr As String = "Démarrage... "
    Public trad_12_fr As String = "Arrêt chargement... "
    Public trad_13_fr As String = "Aucun serveur sélectionné"
    Public trad_14_fr As String = "Aucun port sélectionné"
    Public trad_15_fr As String = "Aucune table sélectionnée"
    Public trad_16_fr As String = "Aucun utilisateur sélectionné"
    Public trad_17_fr As String = "Aucun pilote sélectionné"
    Public trad_18_fr As String = "Aucune base de données sélectionnée"
    Public trad_19_fr As String = "Initialisation"
    Public trad_20_fr As String = "Traitement du fichier... "
    Public trad_21_fr As String = "Problème : " & vbCr & "Le fichier est indisponible data2sql.wlk " & vbCr & "Vous pouvez choisir un autre fichier" & vbCr & " voulez-vous continuer ?"
    Public trad_22_fr As String = "Fin du fichier... "
    Public trad_23_fr As String = "Lecture du fichier "

    Public trad_1_es As String = " Este es el primer uso de este programa, " & vbCr & " Debe introducir los parámetros de conexión a la base de datos "
    Public trad_2_es As String = "Directorio no especificado"
    Public trad_3_es As String = "Altitud no especificada"
    Public trad_err_es As String = "Error"
    Public trad_4_es As String = "Grabación de archivos INI"
    Public trad_5_es As String = "Iniciar VP2SQL"
    Public trad_6_es As String = "S&alir"
    Public trad_7_es As String = "&Mostrar"
    Public trad_8_es As String = " Cargando tabla meteorológica "
    Public trad_9_es As String = "Elige tu directorio"
    Public trad_10_es As String = "Detener VP2SQL el"
    Public trad_11_es As String = "Comienzo... "
    Public trad_12_es As String = "Deje de cargar ..."
    Public trad_13_es As String = "Ningún servidor seleccionado"
    Public trad_14_es As String = "Ningún puerto seleccionado"
    Public trad_15_es As String = "Ninguna tabla seleccionada"
    Public trad_16_es As String = "Ningún usuario seleccionado"
    Public trad_17_es As String = "Ningún controlador seleccionado"
    Public trad_18_es As String = "Ninguna seleccionó ninguna base de datos"
    Public trad_19_es As String = "Inicialización"
    Public trad_20_es As String = "procesamiento de archivos"
    ''' <summary>
    ''' Some parts here are joined with + instead of &amp;. Since every operand is a String, +
    ''' concatenates here just as &amp; does.
    ''' </summary>
    Public trad_21_es As String = "Problema:" & vbCr & "El archivo no está disponible data2sql.wlk" + vbCr + "Puedes elegir otro archivo" & vbCr & "¿te gustaría continuar?"
    Public trad_22_es As String = "Fin del archivo ..."
    Public trad_23_es As String = "Leyendo el archivo"

    Public trad_1_en As String = " This is the first use of this program, " & vbCr & " You must enter the connection parameters to the database "
    Public trad_2_en As String = "Directory not specified"
    Public trad_3_en As String = "Altitude not specified"
    Public trad_err_en As String = "Error"
    Public trad_4_en As String = "INI file registration"
    Public trad_5_en As String = "Launch VP2SQL on"
    Public trad_6_en As String = "E&xit"
    Public trad_7_en As String = "&Show"
    Public trad_8_en As String = "Loading Weather Table"
    Public trad_9_en As String = "Choose your directory"
    Public trad_10_en As String = "Stop VP2SQL on"
    Public trad_11_en As String = "Start-up... "
    Public trad_12_en As String = "Stop loading ..."
    Public trad_13_en As String = "No server selected"
    Public trad_14_en As String = "No port selected"
    Public trad_15_en As String = "No table selected"
    Public trad_16_en As String = "No user selected"
    Public trad_17_en As String = "No driver selected"
    Public trad_18_en As String = "No database selected"
    Public trad_19_en As String = "Initialization"
    Public trad_20_en As String = "File processing..."
    Public trad_21_en As String = "Problem:" & vbCr & "File is unavailable data2sql.wlk" + vbCr + "You can choose another file" & vbCr & "would you like to continue?"
    Public trad_22_en As String = "End of file ..."
    Public trad_23_en As String = "File reading"

    ''' <summary>
    ''' Copies one complete language set into the trad_ fields, trad_err included. The comparisons
    ''' are exact and case-sensitive, so "FR" or an unknown code matches no block and leaves every
    ''' field with its previous value. Calling trad again after changing I_lang switches the whole
    ''' set at once.
    ''' </summary>
    Public Sub trad()

        If I_lang = "fr" Then
            trad_1 = trad_1_fr
            trad_2 = trad_2_fr
            trad_3 = trad_3_fr
            trad_err = trad_err_fr
            trad_4 = trad_4_fr
            trad_5 = trad_5_fr
            trad_6 = trad_6_fr
            trad_7 = trad_7_fr
            trad_8 = trad_8_fr
            trad_9 = trad_9_fr
            trad_10 = trad_10_fr
            trad_11 = trad_11_fr
            trad_12 = trad_12_fr
            trad_13 = trad_13_fr
            trad_14 = trad_14_fr
            trad_15 = trad_15_fr
            trad_16 = trad_16_fr
            trad_17 = trad_17_fr
            trad_18 = trad_18_fr
            trad_19 = trad_19_fr
            trad_20 = trad_20_fr
            trad_21 = trad_21_fr
            trad_22 = trad_22_fr
            trad_23 = trad_23_fr


        End If
        ' The three checks are separate Ifs rather than ElseIf, but the codes are distinct, so at
        ' most one block runs.
        If I_lang = "es" Then
            trad_1 = trad_1_es
            trad_2 = trad_2_es
            trad_3 = trad_3_es
            trad_err = trad_err_es
            trad_4 = trad_4_es
            trad_5 = trad_5_es
            trad_6 = trad_6_es
            trad_7 = trad_7_es
            trad_8 = trad_8_es
            trad_9 = trad_9_es
            trad_10 = trad_10_es
            trad_11 = trad_11_es
            trad_12 = trad_12_es
            trad_13 = trad_13_es
            trad_14 = trad_14_es
            trad_15 = trad_15_es
            trad_16 = trad_16_es
            trad_17 = trad_17_es
            trad_18 = trad_18_es
            trad_19 = trad_19_es
            trad_20 = trad_20_es
            trad_21 = trad_21_es
            trad_22 = trad_22_es
            trad_23 = trad_23_es
        End If

        If I_lang = "en" Then
            trad_1 = trad_1_en
            trad_2 = trad_2_en
            trad_3 = trad_3_en
            trad_err = trad_err_en
            trad_4 = trad_4_en
            trad_5 = trad_5_en
            trad_6 = trad_6_en
            trad_7 = trad_7_en
            trad_8 = trad_8_en
            trad_9 = trad_9_en
            trad_10 = trad_10_en
            trad_11 = trad_11_en
            trad_12 = trad_12_en
            trad_13 = trad_13_en
            trad_14 = trad_14_en
            trad_15 = trad_15_en
            trad_16 = trad_16_en
            trad_17 = trad_17_en
            trad_18 = trad_18_en
            trad_19 = trad_19_en
            trad_20 = trad_20_en
            trad_21 = trad_21_en
            trad_22 = trad_22_en
            trad_23 = trad_23_en
        End If
    End Sub

End Module
