' Stand-in for the game, WolfMP: its console window in user32's window table (stubs/user32),
' what it prints for +connect and +pak, and the console command quit.
Imports System.IO
Imports System.Net
Imports System.Threading

Module WolfMP
    ReadOnly sTable As String = If(Environment.GetEnvironmentVariable("USER32_WINDOWS"), "/tmp/user32-windows")
    ReadOnly hWindows As New List(Of Integer)

    Function Win(ByVal hWnd As Integer, ByVal sFile As String) As String
        Return Path.Combine(sTable, hWnd.ToString, sFile)
    End Function

    Function AddWindow(ByVal sClass As String, ByVal hParent As Integer) As Integer
        Dim hWnd As Integer = 1
        While Directory.Exists(Path.Combine(sTable, hWnd.ToString))
            hWnd += 1
        End While
        Directory.CreateDirectory(Path.Combine(sTable, hWnd.ToString))
        File.WriteAllText(Win(hWnd, "text"), "")
        File.WriteAllText(Win(hWnd, "messages"), "")
        File.WriteAllText(Win(hWnd, "parent"), hParent.ToString)
        File.WriteAllText(Win(hWnd, "class"), sClass)
        hWindows.Add(hWnd)
        Return hWnd
    End Function

    Sub Print(ByVal sLine As String)
        Console.WriteLine(sLine)
        File.AppendAllText(Win(hWindows(2), "text"), sLine & vbCrLf)
    End Sub

    Sub Main(ByVal args() As String)
        Dim hConsole As Integer = AddWindow("Wolf WinConsole", 0)
        Dim hInput As Integer = AddWindow("Edit", hConsole)
        AddWindow("Edit", hConsole)

        Dim sPak As String = Nothing
        For i As Integer = 0 To args.Length - 2
            If args(i) = "+connect" Then
                Dim sAddress() As String = args(i + 1).Split(":"c)
                Dim ip As IPAddress = Dns.GetHostAddresses(sAddress(0)).First(Function(a) a.AddressFamily = Sockets.AddressFamily.InterNetwork)
                ' Only prints this line; the real game would go on to connect.
                Print(args(i + 1) & " resolved to " & ip.ToString & ":" & If(sAddress.Length > 1, sAddress(1), "27960"))
            ElseIf args(i) = "+pak" Then
                sPak = "Main/" & args(i + 1) & ".pk3"
            End If
        Next

        Dim dPak As Date = Now.AddSeconds(3)
        Dim nRead As Integer = 0
        Do
            If sPak IsNot Nothing AndAlso Now > dPak Then
                If File.Exists(sPak) Then
                    Print("Have " & sPak)
                Else
                    ' Left empty, unlike the real game, which writes the download into it.
                    File.Create(sPak & ".tmp").Close()
                    Print("Downloading " & sPak)
                End If
                sPak = Nothing
            End If

            Dim sMessages() As String = File.ReadAllLines(Win(hInput, "messages"))
            For i As Integer = nRead To sMessages.Length - 1
                If sMessages(i) <> "258 13" Then Continue For
                Dim sCommand As String = File.ReadAllText(Win(hInput, "text"))
                File.WriteAllText(Win(hInput, "text"), "")
                Print("]" & sCommand)
                ' All but quit count as unknown, unlike the real console, which runs commands such
                ' as status.
                If sCommand <> "quit" Then
                    Print("Unknown command: " & sCommand)
                    Continue For
                End If
                For Each hWnd As Integer In hWindows
                    Directory.Delete(Path.Combine(sTable, hWnd.ToString), True)
                Next
                Return
            Next
            nRead = sMessages.Length
            Thread.Sleep(100)
        Loop
    End Sub
End Module
