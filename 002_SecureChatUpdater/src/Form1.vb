Imports System.Net
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Threading
Imports System.IO

''' <summary>
''' Drives the whole update as a state machine whose state is the button text. Load compares
''' versions, a click starts the download, and completion verifies the sum, replaces the executable
''' or moves on to the next link.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' CheckIfRunning sets this to True when any process with the main executable's name exists.
    ''' </summary>
    Public MainAppisNotClosed As Boolean
    ''' <summary>
    ''' This indexes RemoteFile for the link being tried. It starts at 1 because slot 0 holds the
    ''' link-list address, and retryUpdate advances it.
    ''' </summary>
    Public urlNumber As Integer = 1
    ''' <summary>
    ''' When True, the next button click only closes the form. Every terminal state (current,
    ''' unavailable, running, failed) sets it.
    ''' </summary>
    Public appDispose As Boolean = False
    ''' <summary>
    ''' While this is 1, StartUpdate downloads and splits the link list. After parsing, it holds the
    ''' index of the last filled RemoteFile slot.
    ''' </summary>
    Public Broi As Int16 = 1
    ''' <summary>
    ''' Holds indexes 0 to 10: slot 0 is the list address and slots from 1 up are the download links
    ''' parsed from it.
    ''' </summary>
    Public RemoteFile(10) As String

#Region "Designer Button Clicks"
    ''' <summary>
    ''' One handler serves every state, choosing its action by the button text that Form1_Load, the
    ''' download handlers and retryUpdate set.
    ''' </summary>
    Private Sub btnStartDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartDownload.Click

        If btnStartDownload.Text = "Click to Update" Then

            StartUpdate()

        End If

        If btnStartDownload.Text = "Update Complete - Run SecureChat" Then

            Dim currentDirectory As String = Environment.CurrentDirectory
            Dim MainApp As String = currentDirectory & "\SecureChat.exe"

            Process.Start(MainApp)
            Me.Dispose()

        End If

        ' This runs after the text checks, so any state that flagged appDispose closes the form on
        ' click.
        If appDispose = True Then

            Me.Dispose()

        End If

    End Sub
#End Region

#Region "Windows Form Events"

    Private Sub client_ProgressChanged(ByVal sender As System.Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)

        Dim bytesIn As Double = e.BytesReceived
        Dim totalBytes As Double = e.TotalBytesToReceive
        ' For example, 512 of 2048 bytes gives 25. When the server sends no length the total is
        ' not positive, and the bar is left unchanged.
        Dim percentage As Double = (bytesIn / totalBytes) * 100

        If totalBytes > 0 Then ProgressBar.Value = CInt(Math.Truncate(percentage))
        btnStartDownload.Text = "Update in Progress"
        Application.DoEvents()

    End Sub

    Private Sub client_DownloadCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

        Dim checkSum As Integer

        ' Only a bar that reached 100 counts as success. An error, a cancellation or an unknown
        ' length all lead to the next link.
        If ProgressBar.Value = 100 Then

            'Check Checksum and Start Update

            Dim currentDirectory As String = Environment.CurrentDirectory
            Dim MainApp As String = currentDirectory & "\SecureChat.exe"
            Dim NewApp As String = currentDirectory & "\SecureChat.upd"
            Dim TestArr As Byte()

            TestArr = ReadByteArray(NewApp)

            Dim cS As Integer
            Dim currentCheckSum As String

            ' The sum is a plain Integer total of byte values. For example, bytes 1, 2 and 250
            ' give "253", which must equal the downloaded text exactly.
            For cS = 0 To TestArr.Length - 1
                checkSum = checkSum + TestArr(cS)
            Next

            currentCheckSum = Convert.ToString(checkSum)

            Dim remoteCheckSum As String = ""
            ' A failed fetch leaves remoteCheckSum empty, so the comparison below fails and
            ' retryUpdate tries the next link.
            Try
                Using client As New WebClient()
                    remoteCheckSum = client.DownloadString("http://updates.example/summ.txt")
                End Using
            Catch ex As Exception
                ' Checksum unavailable - retry with the next link
            End Try

            If remoteCheckSum = currentCheckSum Then
                'GOOD - Continue
            Else
                Application.DoEvents()
                retryUpdate()
                Exit Sub
            End If


            'Kill the SecureChat Process
            Dim mainAppIsClosed As Boolean = False
            ' This makes up to ten rounds: kill every matching process, wait three seconds, then
            ' try to delete the executable. A successful delete is the proof that the file is no
            ' longer held.
            For i = 1 To 10
                Try

                    Dim running() As Process = Process.GetProcessesByName("securechat")
                    Dim ka As Process

                    For Each ka In running
                        ka.Kill()
                    Next

                Catch ex As Exception
                    'Nothing to kill
                End Try

                Thread.Sleep(3000)

                Try
                    My.Computer.FileSystem.DeleteFile(MainApp)
                    mainAppIsClosed = True
                    Exit For
                Catch ex As Exception
                    ' Could not delete
                End Try
            Next

            ' After ten failed rounds (about thirty seconds of waiting), the update stops and the
            ' button becomes an exit.
            If mainAppIsClosed = False Then
                'Unable to kill the main process
                btnStartDownload.Text = "Close SecureChat when installing an update - Exit"
                btnStartDownload.Enabled = True
                appDispose = True
                Exit Sub
            End If

            Thread.Sleep(1000)
            ' The rename happens only after the old executable is deleted, so the name is free for
            ' the downloaded file.
            My.Computer.FileSystem.RenameFile(NewApp, "SecureChat.exe")

            'ask the user to start now?
            Dim result = MessageBox.Show("Update Complete - Run SecureChat", "SecureChat Updater", MessageBoxButtons.YesNo)
            If result = DialogResult.No Then
                Me.Dispose()
            ElseIf result = DialogResult.Yes Then
                Process.Start(MainApp)
                Me.Dispose()
            End If

            btnStartDownload.Enabled = True
            btnStartDownload.Text = "Update Complete - Run SecureChat"
            ProgressBar.Value = 0
            PictureBox2.Visible = False
            ProgressBar.Visible = False

            Exit Sub

        Else
            Application.DoEvents()
            retryUpdate()
            Exit Sub
        End If

    End Sub

#End Region

#Region "Normal Functions"

    ''' <summary>
    ''' Reads the whole file in one call, sized from FileInfo and cast to Integer. A read failure
    ''' returns Nothing.
    ''' </summary>
    Function ReadByteArray(ByVal Ime As String) As Byte()
        Dim fi As FileInfo = New FileInfo(Ime)
        Dim size As Long = fi.Length
        Dim fs As FileStream
        fs = New FileStream(Ime, FileMode.Open, FileAccess.Read)
        Dim br As BinaryReader
        br = New BinaryReader(fs)
        Dim result As Byte()
        Try
            result = br.ReadBytes(CInt(size))
        Catch ex As Exception
            result = Nothing
        End Try
        br.Close()
        fs.Close()
        Return result
    End Function

    ''' <summary>
    ''' Looks up processes by name. If the lookup throws, MainAppisNotClosed keeps its previous
    ''' value.
    ''' </summary>
    Private Sub CheckIfRunning()
        Try
            Dim Proc() As Process = Process.GetProcessesByName("SecureChat")

            If Proc.Count > 0 Then
                MainAppisNotClosed = True
                Exit Sub
            Else
                MainAppisNotClosed = False
                Exit Sub
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Lbl1 - Current Version
        'Lbl2 - Last Version

        CheckVersion()
        ' CheckVersion disposes the form on a major update, so Load must stop here before touching
        ' controls.
        If Me.IsDisposed Then Exit Sub
        CheckIfRunning()

        If MainAppisNotClosed = True Then
            'App is Running
            btnStartDownload.Text = "Close SecureChat when installing an update - Exit"
            btnStartDownload.Enabled = True
            appDispose = True
            Exit Sub
        End If

        ' These checks run in order and a later one overrides an earlier one. When both labels are
        ' empty, the unavailable message replaces the current message.
        If lblCurrent.Text = lblRemote.Text Then
            btnStartDownload.Text = "Your Version is Current - Exit"
            btnStartDownload.Enabled = True
            appDispose = True
        End If

        If lblRemote.Text = "" Then
            btnStartDownload.Text = "Update Server Unavailable - Exit"
            btnStartDownload.Enabled = True
            appDispose = True
        End If

        If lblRemote.Text <> "" And lblRemote.Text <> lblCurrent.Text Then
            btnStartDownload.Text = "Click to Update"
            btnStartDownload.Enabled = True
            appDispose = False
        End If


    End Sub


    ''' <summary>
    ''' The first call fetches the link list (up to ten tries) and splits it into RemoteFile. Later
    ''' calls, with Broi above 1, reuse the list and start the download for RemoteFile(urlNumber).
    ''' </summary>
    Private Sub StartUpdate()

        PictureBox2.Visible = True
        ProgressBar.Visible = True
        Dim client As WebClient = New WebClient()

        'Based on my server version
        RemoteFile(0) = "http://updates.example/downlinks/Links.txt"

        Dim currentDirectory As String
        Dim UpdDown As String
        Dim NewApp As String
        Dim UpdContent As String
        Dim wclient As WebClient = New WebClient()
        UpdContent = ""

        If Broi = 1 Then

            For i = 1 To 10
                Try
                    UpdContent = wclient.DownloadString(RemoteFile(0))
                Catch ex As Exception
                    UpdContent = ""
                    Continue For
                End Try
                Exit For
            Next

            ' If all ten fetches fail, the method returns with no download started.
            If UpdContent = "" Then
                Exit Sub
            End If

            ' Characters with codes above 13 build the current link. A lower code ends it and the
            ' extra i + 1 skips the next character. For "a", CR, LF, "b", CR, LF (length 6): slot
            ' 1 gets "a", Broi becomes 2 at i=2, slot 2 gets "b", and i=5 equals length minus 1,
            ' so the loop exits with Broi = 2.
            For i = 1 To Len(UpdContent)

                If Asc(Mid(UpdContent, i, 1)) > 13 Then
                    RemoteFile(Broi) = RemoteFile(Broi) & Mid(UpdContent, i, 1)

                Else

                    If i = Len(UpdContent) - 1 Then
                        Exit For
                    End If

                    i = i + 1
                    Broi = Broi + 1

                End If
            Next


        End If


        currentDirectory = Environment.CurrentDirectory
        NewApp = currentDirectory & "\SecureChat.upd"
        UpdDown = RemoteFile(urlNumber)

        ' Each call attaches both handlers to a new client, so each client raises its events only
        ' once.
        AddHandler client.DownloadProgressChanged, AddressOf client_ProgressChanged
        AddHandler client.DownloadFileCompleted, AddressOf client_DownloadCompleted

        ' The download runs asynchronously, and client_DownloadCompleted decides what happens
        ' next.
        client.DownloadFileAsync(New Uri(UpdDown), NewApp)

        btnStartDownload.Enabled = False


    End Sub

    ''' <summary>
    ''' Moves to the next link, removes any partial file from the current directory and restarts the
    ''' download. With Broi = 2, the first retry tries link 2 and the second reaches 3, which equals
    ''' Broi + 1, so it stops.
    ''' </summary>
    Private Sub retryUpdate()

        'switch servers
        urlNumber += 1


        Try

            My.Computer.FileSystem.DeleteFile("SecureChat.upd")

        Catch ex As Exception
        End Try

        If urlNumber = Broi + 1 Then
            btnStartDownload.Text = "Unable to Update - Exit"
            btnStartDownload.Enabled = True
            PictureBox2.Visible = False
            ProgressBar.Visible = False
            appDispose = True
            Exit Sub
        End If

        btnStartDownload.Text = "Connecting to Update Server - Retry (" & urlNumber & ")"

        ' DoEvents repaints the retry text before Sleep blocks the UI thread for three seconds.
        Application.DoEvents()
        Thread.Sleep(3000)
        Application.DoEvents()

        StartUpdate()

    End Sub

    ''' <summary>
    ''' Reads the local executable's file version and the remote version text into the labels that
    ''' Form1_Load compares. A missing file or an unreachable server leaves the matching value
    ''' empty.
    ''' </summary>
    Private Sub CheckVersion()

        'Check if the file Exist in a folder
        'IF - YES - compare the files and decide to download - IF OK
        'IF NO - go and download

        Dim currentDirectory As String = Environment.CurrentDirectory
        Dim MainApp As String = currentDirectory & "\SecureChat.exe"

        Dim currentV As String = ""

        Try
            Dim MyFileV As FileVersionInfo = FileVersionInfo.GetVersionInfo(MainApp)
            currentV = MyFileV.FileVersion
        Catch ex As Exception
            ' File Doesnt Exist - this should not happen!
        End Try

        Dim remoteVersion As String = ""

        ' Check the version form the internet
        Try
            Using client As New WebClient()
                remoteVersion = client.DownloadString("http://updates.example/ver.txt")
            End Using
        Catch ex As Exception
            ' Server unreachable - Update Server Unavailable
        End Try

        ' Only the exact remote text "major" triggers the manual-update message and closes the
        ' form.
        If remoteVersion = "major" Then
            'MAJOR UPGRADE on the way - go and re-download the files
            Dim newVmajor = MessageBox.Show("Major update available - Manual update required", "SecureChat Updater", MessageBoxButtons.OK)
            If newVmajor = DialogResult.OK Then
                Me.Dispose()
                Exit Sub
            End If
        End If

        lblCurrent.Text = currentV
        lblRemote.Text = remoteVersion

    End Sub
#End Region

End Class
