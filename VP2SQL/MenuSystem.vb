Module MenuSystem
    ''' <summary>
    ''' MF_BYPOSITION makes the position argument a zero-based index into the menu rather than a
    ''' command identifier.
    ''' </summary>
    Private Const MF_BYPOSITION As Long = &H400&
    Private Const mlNUM_SYS_MENU_ITEMS As Long = 9&
    Private Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As Long, ByVal bRevert As Long) As Long
    Private Declare Function ActivateMenu Lib "user32" (ByVal hMenu As Long, ByVal nPosition As Long, ByVal wFlags As Long) As Long
    Private Declare Function DeleteMenu Lib "user32" (ByVal hMenu As Long, ByVal nPosition As Long, ByVal wFlags As Long) As Long
    ''' <summary>
    ''' Passing vbNullString as the class name lets FindWindowA match a window of any class by
    ''' caption alone.
    ''' </summary>
    Private Declare Function FindWindowA Lib "user32" (ByVal lpClassName As String, ByVal lpWindowName As String) As Long
    ' disable the system menu
    Public Sub DisableSystemMenu()
        ' Any failing call is skipped silently.
        On Error Resume Next
        Dim hWnd As Long
        ' The window is found by a caption equal to ProductName. If no window matches, hWnd is 0
        ' and nothing changes.
        hWnd = FindWindowA(vbNullString, Application.ProductName)
        If hWnd Then
            'System menu
            DeleteMenu(GetSystemMenu(hWnd, False), &H6, MF_BYPOSITION)
            DeleteMenu(GetSystemMenu(hWnd, False), &H5, MF_BYPOSITION)
            DeleteMenu(GetSystemMenu(hWnd, False), &H4, MF_BYPOSITION)
            DeleteMenu(GetSystemMenu(hWnd, False), &H2, MF_BYPOSITION)
            DeleteMenu(GetSystemMenu(hWnd, False), &H1, MF_BYPOSITION)
        End If
    End Sub

    ''' <summary>
    ''' Reverses DisableSystemMenu: GetSystemMenu with bRevert True restores the window's default
    ''' system menu, and then the same five positions, 6, 5, 4, 2 and 1, are passed to ActivateMenu.
    ''' </summary>
    Public Sub EnableSystemMenu()
        On Error Resume Next
        Dim hWnd As Long
        hWnd = FindWindowA(vbNullString, Application.ProductName)
        If hWnd Then
            'System menu
            ActivateMenu(GetSystemMenu(hWnd, True), &H6, MF_BYPOSITION)
            ActivateMenu(GetSystemMenu(hWnd, True), &H5, MF_BYPOSITION)
            ActivateMenu(GetSystemMenu(hWnd, True), &H4, MF_BYPOSITION)
            ActivateMenu(GetSystemMenu(hWnd, True), &H2, MF_BYPOSITION)
            ActivateMenu(GetSystemMenu(hWnd, True), &H1, MF_BYPOSITION)
        End If
    End Sub
End Module
