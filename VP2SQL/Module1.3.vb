' Win32 calls for sleeping and pumping the thread's message queue, plus the file paths the program
' uses under the user's Documents folder. DoEv empties the queue through the shared msg_ buffer so
' windows keep repainting during long work, then returns without waiting.
Imports System.Runtime.InteropServices

Partial Module Module1
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    Public Structure msg
        Dim hWnd As Integer
        Dim MESSAGE As Integer
        Dim wParam As Integer
        Dim lParam As Integer
        Dim time As Integer
        Dim pt As POINTAPI
    End Structure

    Public Structure POINTAPI
        Dim X As Integer
        Dim Y As Integer
    End Structure

    Public Declare Function PeekMessage Lib "user32" _
    Alias "PeekMessageA" _
    (ByRef lpMsg As msg, _
    ByVal hWnd As Integer, _
    ByVal wMsgFilterMin As Integer, _
    ByVal wMsgFilterMax As Integer, _
    ByVal wRemoveMsg As Integer) _
   As Integer

    Public Declare Function TranslateMessage Lib "user32" _
    (ByRef lpMsg As msg) _
   As Integer

    Public Declare Function DispatchMessage Lib "user32" _
    Alias "DispatchMessageA" _
    (ByRef lpMsg As msg) _
   As Integer

    Public Const PM_REMOVE = &H1
    Public Const PM_NOYIELD = &H2
    Public Const PM_NOREMOVE = &H0

    ''' <summary>
    ''' Reused by each DoEv call; PeekMessage fills it before TranslateMessage and DispatchMessage
    ''' read it.
    ''' </summary>
    Private msg_ As msg

    Public METEO_REPERT As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

    ''' <summary>
    ''' Takes its folder from DB.db.METEO_REPERT, while the three paths below build on this module's
    ''' METEO_REPERT.
    ''' </summary>
    Public METEO_COPY As String = DB.db.METEO_REPERT & "\VP2SQL.wlk"
    Public METEO_INI As String = METEO_REPERT & "\VP2SQL.INI"
    Public METEO_DB As String = METEO_REPERT & "\VP2SQL.DB"
    Public METEO_LOG As String = METEO_REPERT & "\DATA2SQL.LOG"

    Public Running As Boolean

    Public Sub DoEv()
        ' PM_REMOVE takes each message off the queue, so the loop ends once PeekMessage returns
        ' zero for an empty queue.
        While PeekMessage(msg_, 0, 0, 0, PM_REMOVE)
            TranslateMessage(msg_)
            DispatchMessage(msg_)
        End While
    End Sub
End Module
