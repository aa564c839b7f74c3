''' <summary>
''' Declares the ANSI Shell_NotifyIcon call and its structure for adding, changing and removing a
''' notification-area icon. AJOUT, MODIF and SUPPRIME choose the operation, while MESSAGE, Icone and
''' TIP are uFlags bits marking which IconeTray fields hold valid data. The mouse codes identify
''' events the shell reports with uCallbackMessage. IconeT is the shared instance, and szTip is
''' marshalled as a fixed 64-character array.
''' </summary>
Module NTsrvMod
    Public Declare Function Shell_NotifyIcon Lib "shell32" _
    Alias "Shell_NotifyIconA" _
    (ByVal dwMessage As Integer, _
    ByRef pnid As IconeTray) _
         As Boolean
    Public IconeT As IconeTray
    Public Const AJOUT = &H0
    Public Const MODIF = &H1
    Public Const SUPPRIME = &H2
    Public Const MOUSEMOVE = &H200
    Public Const MESSAGE = &H1
    Public Const Icone = &H2
    Public Const TIP = &H4
    Public Const DOUBLE_CLICK_GAUCHE = &H203
    Public Const BOUTON_GAUCHE_POUSSE = &H201
    Public Const BOUTON_GAUCHE_LEVE = &H202
    Public Const DOUBLE_CLICK_DROIT = &H206
    Public Const BOUTON_DROIT_POUSSE = &H204
    Public Const BOUTON_DROIT_LEVE = &H205

    Public Structure IconeTray
        Dim cbSize As Integer
        Dim hWnd As Integer
        Dim uID As Integer
        Dim uFlags As Integer
        Dim uCallbackMessage As Integer
        Dim hIcon As Integer
        <VBFixedString(64), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=64)> Public szTip() As Char
    End Structure
End Module
