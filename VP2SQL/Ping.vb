Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Module NTsrvMod
    Public IconeT As IconeTray

    ''' <summary>
    ''' Field order and sizes follow the ANSI NOTIFYICONDATA layout, and cbSize must hold the
    ''' structure's byte size before each call.
    ''' </summary>
    Public Structure IconeTray
        Dim cbSize As Integer
        Dim hWnd As Integer
        Dim uID As Integer
        Dim uFlags As Integer
        Dim uCallbackMessage As Integer
        Dim hIcon As Integer
        ''' <summary>
        ''' The tip is marshalled inline as exactly 64 ANSI characters, including the terminating
        ''' null.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64), VBFixedString(64)> Dim szTip() As Char
    End Structure

    Public Declare Function Shell_NotifyIcon Lib "shell32" Alias "Shell_NotifyIconA" (ByVal dwMessage As Integer, ByRef pnid As IconeTray) As Boolean
    'Constantes pour la manipulation de la structure IconeTray
    Public Const AJOUT As Integer = &H0 'Ajoute au systray
    Public Const MODIF As Integer = &H1 'Modifie l'icones dans le systray
    Public Const SUPPRIME As Integer = &H2 'Supprimme une entée du systray
    ''' <summary>
    ''' When this is used as uCallbackMessage, the mouse message for the click arrives in lParam.
    ''' </summary>
    Public Const MOUSEMOVE As Integer = &H200
    ''' <summary>
    ''' These flags are combined with Or in uFlags, and the shell reads only the fields whose flag
    ''' is set.
    ''' </summary>
    Public Const MESSAGE As Integer = &H1 'Masque pour le membre uflags
    Public Const Icone As Integer = &H2 'Masque pour le membre uflags
    Public Const TIP As Integer = &H4 'Masque pour le membre uflags

    'Constantes des messages du systray
    Public Const DOUBLE_CLICK_GAUCHE As Integer = &H203 'Double cliqque gauche de souris
    Public Const BOUTON_GAUCHE_POUSSE As Integer = &H201 'Bouton gauche de la souris poussé
    Public Const BOUTON_GAUCHE_LEVE As Integer = &H202 'Bouton gauche de la souris levé
    Public Const DOUBLE_CLICK_DROIT As Integer = &H206 'Double cliqque droit de souris
    Public Const BOUTON_DROIT_POUSSE As Integer = &H204 'Bouton droit de la souris poussé
    Public Const BOUTON_DROIT_LEVE As Integer = &H205 'Bouton droit de la souris levé
End Module
Module Ping
    Public Const PING_RESULTS As String = "d:\html\ping.txt"
    Public Pings As String
    Public ERREUR As Boolean

End Module
