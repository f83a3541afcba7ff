Imports System.IO
Public Class Form1

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Go()
    End Sub
    Private Sub Go()
        Dim SkypeInstalled As Boolean

        Try
            Dim tName As Object
            Dim tdisplayver As String = Nothing
            Dim tregpath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products"
            Dim tregkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(tregpath)
            For Each tregstr As String In tregkey.GetSubKeyNames
                ' Products lacking InstallProperties or DisplayName throw here and are skipped.
                Try
                    tName = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(tregpath).OpenSubKey(tregstr).OpenSubKey("InstallProperties").GetValue("DisplayName")
                    ' Excludes names containing "Secure" so the add-on's own installer entry is
                    ' not taken for Skype.
                    If InStr(tName.ToString, "Skype") > 0 And InStr(tName.ToString, "Secure") = 0 Then
                        SkypeInstalled = True
                        Exit For
                    End If


                Catch ex As Exception

                End Try

            Next
        Catch ex As Exception

        End Try

        If SkypeInstalled = False Then

            Try
                ' Drive letter of the system folder, e.g. "C" from "C:\Windows\system32".
                Dim tSystemId As String = Environment.SystemDirectory.Substring(0, 1)

                If File.Exists(tSystemId & ":\Program Files\Skype\Phone\Skype.exe") Then SkypeInstalled = True

                If File.Exists(tSystemId & ":\Program Files (x86)\Skype\Phone\Skype.exe") Then SkypeInstalled = True


            Catch ex As Exception

            End Try
        End If

        If SkypeInstalled = False Then
            Timer1.Enabled = False
            ' The form is designed fully transparent, so the notice appears only when Skype is
            ' missing. The timer is stopped so the notice stays open.
            Me.Opacity = 1
            Exit Sub

        End If

        Dim tCurrentDirectory As String = Environment.CurrentDirectory
        Dim tStartupPath As String = tCurrentDirectory & "\SecureChat.exe"

        ' The path is resolved from the current directory, not the executable's folder.
        Process.Start(tStartupPath, 1)

    End Sub

    ''' <summary>
    ''' Every path disposes the main form, which ends the application. The timer is therefore a
    ''' single check, 15 seconds after start.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            Dim NewProcess As Boolean
            Dim chatProcesses() As Process = Process.GetProcessesByName("securechat")
            NewProcess = True

            For Each chatProcess As Process In chatProcesses
                NewProcess = False
                If chatProcess.MainWindowTitle = "" Then

                    chatProcess.Kill()
                    Dim tCurrentDirectory As String = Environment.CurrentDirectory
                    Dim tStartupPath As String = tCurrentDirectory & "\SecureChat.exe"


                    Threading.Thread.Sleep(3000)
                    Process.Start(tStartupPath, 1)

                    Me.Dispose()
                Else
                    Me.Dispose()
                End If
            Next
            If NewProcess Then
                Me.Dispose()
            End If

        Catch ex As Exception
            Me.Dispose()
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Me.Dispose()

    End Sub

End Class
