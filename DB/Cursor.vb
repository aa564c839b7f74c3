' Cursor.Hide hides the mouse pointer by calling user32's ShowCursor through UnsafeNativeMethods,
' but only after demanding UI permission over all windows. UnsafeNativeMethods also holds ANSI
' message APIs and a private loop that drains and dispatches the thread's pending messages.
Imports System.Security
Imports System.Security.Permissions
Imports System
Imports System.Runtime.InteropServices

Public NotInheritable Class Cursor
    Private Sub New()
    End Sub
    ' Methods
    Public Shared Sub Hide()
        Dim permission As New UIPermission(UIPermissionWindow.AllWindows)
        ' Demand throws a SecurityException when a caller lacks the permission, so ShowCursor is
        ' reached only after the check passes.
        permission.Demand()
        ' ShowCursor(False) lowers the display counter and the pointer hides only once it drops
        ' below zero, so a pointer shown twice needs two calls.
        UnsafeNativeMethods.ShowCursor(False)
    End Sub


End Class

''' <summary>
''' This attribute skips the unmanaged-code stack walk for these calls, which is why Hide makes its
''' own permission demand.
''' </summary>
<SuppressUnmanagedCodeSecurity()>
Friend NotInheritable Class UnsafeNativeMethods
    Private Sub New()
    End Sub

    Private Const PM_REMOVE As Integer = 1

    ' Methods
    Private Shared Sub MyDoEvents()
        Dim winMsg As Msg
        ' Window 0 with filters 0,0 takes any message for this thread, and PM_REMOVE removes each
        ' one, so the loop ends once the queue is empty.
        Do While (PeekMessage(winMsg, 0, 0, 0, PM_REMOVE) <> 0)
            TranslateMessage(winMsg)
            DispatchMessage(winMsg)
        Loop
    End Sub

    <DllImport("user32", EntryPoint:="PeekMessageA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Private Shared Function PeekMessage(ByRef lpMsg As Msg, ByVal hWnd As Integer, ByVal wMsgFilterMin As Integer, ByVal wMsgFilterMax As Integer, ByVal wRemoveMsg As Integer) As Integer
    End Function

    <DllImport("user32", EntryPoint:="TranslateMessage", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Private Shared Function TranslateMessage(ByRef lpMsg As Msg) As Integer
    End Function

    <DllImport("user32", EntryPoint:="DispatchMessageA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Private Shared Function DispatchMessage(ByRef lpMsg As Msg) As Integer
    End Function

    <DllImport("user32.dll", ExactSpelling:=True, CharSet:=CharSet.Auto)>
    Friend Shared Function ShowCursor(<MarshalAs(System.Runtime.InteropServices.UnmanagedType.Bool)> ByVal bShow As Boolean) As Integer
    End Function


    ''' <summary>
    ''' Field order follows the Win32 MSG structure that PeekMessage fills.
    ''' </summary>
    Private Structure Msg
        Public hWnd As Integer
        Public MESSAGE As Integer
        Public wParam As Integer
        Public lParam As Integer
        Public time As Integer
        Public pt As POINTAPI
    End Structure

    Private Structure POINTAPI
        Public X As Integer
        Public Y As Integer
    End Structure


End Class
