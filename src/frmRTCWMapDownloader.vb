Imports System.Net
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports RTCWMapDownloader.mapdb

Public Class frmRTCWMapDownloader
    Dim sURL As String = ""
    Dim sIP As String = ""
    Dim RTCWPath As String = ""

    ''' <summary>
    ''' Runs when the watcher reports a new file under the game's Main folder. The name minus its
    ''' last extension is looked up through getURL, so a created name a.b.c is queried as a.b.
    ''' </summary>
    Private Sub fswMaps_Created(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles fswMaps.Created
        Try
            Try
                Dim ws = New mapdb.InteropTest
                ' If getURL throws, its message is shown and execution continues with sURL
                ' unchanged.
                sURL = ws.getURL(Path.GetFileNameWithoutExtension(e.Name))
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error",MessageBoxButtons.OK,MessageBoxIcon.Stop)
            End Try

            ' An empty URL means there is nothing to download, so the stored values are cleared,
            ' scanning resumes and a beep is played.
            If Not sURL = "" Then
                ' Kept in sIP so that LaunchAndConnect can pass it after +connect once the
                ' download finishes.
                sIP = Console.GetServerIP

                ' The scanner stays paused for the whole download and is restarted by the
                ' completion handler. Once WolfMP is gone, a tick would otherwise clear RTCWPath,
                ' which the download path and LaunchAndConnect still need.
                tmrProcessScanner.Stop()
                Console.SendText("quit")

                ShowNow()
                CheckTMPFiles()

                ' The target is Main\ plus the same extension-less name. This path is also the
                ' user state that the completion handler deletes on failure.
                InitiateDownload(sURL, RTCWPath & "\Main\" & Path.GetFileNameWithoutExtension(e.Name))

                lblFile.Text = "File: " & Path.GetFileNameWithoutExtension(e.Name)
            Else
                ResetIPAndUrl()
                tmrProcessScanner.Start()
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub InitiateDownload(ByVal remoteUrl As String, ByVal localFilePath As String)
        pbStatus.Value = 0

        ' One WebClient is created on first use and then reused. Assigning the WithEvents field
        ' wires up the progress and completion handlers below.
        If fileDownloader Is Nothing Then
            fileDownloader = New WebClient
        End If
        ' Returns at once; progress and the final outcome arrive only through the two handlers
        ' below.
        fileDownloader.DownloadFileAsync(New Uri(remoteUrl), localFilePath, localFilePath)
    End Sub

    Private WithEvents fileDownloader As WebClient

    Private Sub fileDownloader_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles fileDownloader.DownloadProgressChanged
        ' Scales the percentage to the bar's range: Maximum 200 at 37 percent gives 74.
        pbStatus.Value = Math.Round(pbStatus.Maximum * e.ProgressPercentage / 100)

        lblBDownloaded.Text = "Downloaded: " & clsHelper.BytesToMegabytes(e.BytesReceived) & " MB"
        lblBTotal.Text = "Total size: " & clsHelper.BytesToMegabytes(e.TotalBytesToReceive) & " MB"
    End Sub

    Private Sub fileDownloader_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles fileDownloader.DownloadFileCompleted
        pbStatus.Value = 0
        lblFile.Text = "File: "
        lblBDownloaded.Text = "Downloaded: "
        lblBTotal.Text = "Total size: "

        ' Leftover .pk3.tmp files are swept on both success and failure, before the form hides.
        CheckTMPFiles()
        HideNow()
        If e.Error Is Nothing AndAlso Not e.Cancelled Then
            LaunchAndConnect()
        Else
            ' e.UserState is the local path given to DownloadFileAsync, so this removes the
            ' incomplete file.
            File.Delete(e.UserState)
            MessageBox.Show("Failed to download the map.", "Error",MessageBoxButtons.OK,MessageBoxIcon.Stop)
        End If
        ResetIPAndUrl()

        tmrProcessScanner.Start()
    End Sub

    Private Sub btnLaunch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LaunchAndConnect()
    End Sub

    Private Sub LaunchAndConnect()
        Try
            Dim myWolfProcess As New Process
            myWolfProcess.StartInfo.WorkingDirectory = RTCWPath
            myWolfProcess.StartInfo.Arguments = "+connect " & sIP
            myWolfProcess.StartInfo.FileName = RTCWPath & "\WolfMP.exe"
            myWolfProcess.Start()

            tmrProcessScanner.Start()
        Catch ex As Exception
            MsgBox(RTCWPath)
            MessageBox.Show("Failed to launch WolfMP.exe." & vbCrLf & "Check if the installation directory is correct.", "Error",MessageBoxButtons.OK,MessageBoxIcon.Stop)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every file in Main whose name ends with .pk3.tmp (case-sensitive). Any I/O error
    ''' ends the sweep silently.
    ''' </summary>
    Private Sub CheckTMPFiles()
        Dim sCurrentFile As String

        Try
            If Directory.Exists(RTCWPath & "\Main") = True Then
                For Each sCurrentFile In Directory.GetFiles(RTCWPath & "\Main")
                    If sCurrentFile.EndsWith(".pk3.tmp") Then
                        File.Delete(sCurrentFile)
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmRTCWMapDownloader_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not fileDownloader Is Nothing Then
            If fileDownloader.IsBusy = True Then
                ' Closing is refused while a download is running, because the completion handler
                ' still updates this form's controls and timer.
                e.Cancel = True
                MessageBox.Show("Please wait until download finishes.", "Error",MessageBoxButtons.OK,MessageBoxIcon.Information)
            End If
        End If
    End Sub

    Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        frmAbout.ShowDialog()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ShowNow()
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        ' Switching TopMost on and then off brings the window to the front without leaving it
        ' pinned above other windows.
        Me.TopMost = True
        Me.TopMost = False
        Me.Opacity = 100
    End Sub

    Private Sub HideNow()
        Me.Hide()
        Me.Opacity = 0
    End Sub

    Private Sub ResetIPAndUrl()
        sURL = ""
        sIP = ""
    End Sub

    Private Sub tmrProcessScanner_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrProcessScanner.Tick
        Try
            Dim objProcess As Process

            ' Polls all processes for WolfMP; the first match decides the game folder.
            For Each objProcess In Process.GetProcesses
                If objProcess.ProcessName = "WolfMP" Then
                    Dim sWolfPath As String = Path.GetDirectoryName(objProcess.MainModule.FileName)

                    ' An unchanged folder needs nothing redone, so the watcher is not reset on
                    ' every tick.
                    If RTCWPath = sWolfPath Then Exit Sub

                    RTCWPath = sWolfPath

                    fswMaps.Path = RTCWPath & "\Main"
                    fswMaps.EnableRaisingEvents = True
                    CheckTMPFiles()

                    Exit Sub
                End If
            Next

            ' With no WolfMP running, the folder is forgotten and watching stops, so the next
            ' detection re-arms fswMaps even for the same folder.
            If Not RTCWPath = "" Then
                RTCWPath = ""
                fswMaps.EnableRaisingEvents = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmRTCWMapDownloader_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form starts invisible and off the taskbar; only ShowNow brings it up, during a
        ' download.
        Me.Opacity = 0
        Me.ShowInTaskbar = False
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        ' Skips opening while the About form already has a handle, such as when it is already
        ' shown.
        If Not frmAbout.IsHandleCreated Then
            frmAbout.ShowDialog()
        End If
    End Sub
End Class
