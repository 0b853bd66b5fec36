Imports System.Runtime.InteropServices
Imports System.Text

'The running game's console window, through user32.dll.
Public Class Console
    ''' <summary>
    ''' Win32 message codes: set text, get text, get text length, and a typed character.
    ''' </summary>
    Private Const WM_SETTEXT As Integer = &HC
    Private Const WM_GETTEXT As Integer = &HD
    Private Const WM_GETTEXTLENGTH As Integer = &HE
    Private Const WM_CHAR As Integer = &H102

    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function FindWindowEx(ByVal hwndParent As IntPtr, ByVal hwndChildAfter As IntPtr, ByVal lpszClass As String, ByVal lpszWindow As String) As IntPtr
    End Function

    ''' <summary>
    ''' The overloads differ only in how lParam is marshalled: a plain number, a String passed as a
    ''' pointer to its text for WM_SETTEXT, or a StringBuilder buffer that WM_GETTEXT fills.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As String) As IntPtr
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As StringBuilder) As IntPtr
    End Function

    ''' <summary>
    ''' Replaces the text of the console's first Edit child, its input line, then sends character
    ''' 13, a carriage return, as if Enter were typed; the text must be set first.
    ''' </summary>
    Public Shared Sub SendText(ByVal sText As String)
        Dim hInput As IntPtr = FindWindowEx(FindWindow("Wolf WinConsole", Nothing), IntPtr.Zero, "Edit", Nothing)

        SendMessage(hInput, WM_SETTEXT, IntPtr.Zero, sText)
        SendMessage(hInput, WM_CHAR, New IntPtr(13), IntPtr.Zero)
    End Sub

    Public Shared Function GetServerIP() As String
        Dim sIP As String = ""
        Dim hConsole As IntPtr = FindWindow("Wolf WinConsole", Nothing)
        If hConsole = IntPtr.Zero Then Return sIP

        ' The output buffer is the next Edit child after the input line.
        Dim hBuffer As IntPtr = FindWindowEx(hConsole, FindWindowEx(hConsole, IntPtr.Zero, "Edit", Nothing), "Edit", Nothing)
        ' The extra character is room for the terminating null, which WM_GETTEXT counts within the
        ' size passed as wParam.
        Dim sbText As New StringBuilder(SendMessage(hBuffer, WM_GETTEXTLENGTH, IntPtr.Zero, IntPtr.Zero).ToInt32 + 1)
        SendMessage(hBuffer, WM_GETTEXT, New IntPtr(sbText.Capacity), sbText)

        For Each sLine As String In sbText.ToString.Split(New Char() {vbCr, vbLf})
            If sLine.Contains("resolved to ") Then sIP = sLine.Substring(sLine.IndexOf("resolved to ") + 12)
        Next
        Return sIP
    End Function
End Class
