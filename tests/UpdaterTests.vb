Public Class UpdaterTests
    Implements IDisposable

    Private ReadOnly folder As String = NewCurrentFolder(SecureChatBuild("1.0"))
    Private ReadOnly form As New SecureChat_Updater.Form1()
    Private ReadOnly asked As New List(Of String)
    ''' <summary>
    ''' No is the reply given to any message box unless a test sets another, and each box's text is
    ''' recorded in asked.
    ''' </summary>
    Private answer As DialogResult = DialogResult.No
    ''' <summary>
    ''' Initializers run in declaration order, so answer and asked exist before this timer's lambda
    ''' is built, and the lambda reads the field on each tick.
    ''' </summary>
    Private ReadOnly answering As Timer = AnswerMessageBoxes(Function() answer, asked)
    Private chat As Process

    ' Nothing leaves the file out, so the server answers 404.
    Private Shared Sub Publish(ByVal name As String, ByVal content As String)
        If content Is Nothing Then
            File.Delete(Path.Combine(Published, name))
        Else
            File.WriteAllText(Path.Combine(Published, name), content)
        End If
    End Sub

    Private Function Button() As Button
        Return CType(form.Controls("btnStartDownload"), Button)
    End Function

    <Theory>
    <InlineData("1.0.0.0", "Your Version is Current - Exit")>
    <InlineData("", "Update Server Unavailable - Exit")>
    <InlineData(Nothing, "Update Server Unavailable - Exit")>
    <InlineData("2.0.0.0", "Click to Update")>
    Public Sub Load_ComparesVersionsAndAnExitStateCloses(ByVal remote As String, ByVal expected As String)
        Publish("ver.txt", remote)
        form.Show()
        Assert.Equal("1.0.0.0", form.Controls("lblCurrent").Text)
        ' A missing ver.txt shows as an empty remote label, like an empty file, and both lead to
        ' the Unavailable state.
        Assert.Equal(If(remote, ""), form.Controls("lblRemote").Text)
        Assert.Equal(expected, Button().Text)
        Button().PerformClick()
        ' Only the states whose text ends in Exit close the form on click; Click to Update leaves
        ' it open.
        Assert.Equal(expected.EndsWith("Exit"), form.IsDisposed)
    End Sub

    <Fact>
    Public Sub Load_MajorAsksForAManualUpdateAndCloses()
        Publish("ver.txt", "major")
        ' OK dismisses the manual-update box, after which the form must have closed with no other
        ' box asked.
        answer = DialogResult.OK
        form.Show()
        Assert.Equal({"Major update available - Manual update required"}, asked)
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub Load_WithSecureChatRunningAsksToCloseIt()
        Publish("ver.txt", "2.0.0.0")
        chat = StartNativeSecureChat()
        form.Show()
        Assert.Equal("Close SecureChat when installing an update - Exit", Button().Text)
    End Sub

    <Fact>
    Public Sub ClickToUpdate_TriesTheNextLinkAndReplacesSecureChat()
        Dim build As String = SecureChatBuild("2.0")
        File.Copy(build, Path.Combine(Published, "SecureChat-2.0.exe"), True)
        Publish("ver.txt", "2.0.0.0")
        ' The checksum is the decimal sum of every byte of the build as an Integer, e.g. bytes 1,
        ' 2 and 255 publish "258".
        Publish("summ.txt", File.ReadAllBytes(build).Sum(Function(b) CInt(b)).ToString())
        ' The first link answers 404, so the test passes only if the form falls through to the
        ' second link.
        Publish("downlinks/Links.txt", "http://updates.example/missing.exe" & vbCrLf & "http://updates.example/SecureChat-2.0.exe" & vbCrLf)
        form.Show()
        Button().PerformClick()
        ' Download and checksum run while the loop is pumped, so the wait allows 60 seconds rather
        ' than the default 30.
        Assert.True(PumpUntil(Function() form.IsDisposed, 60))
        Assert.Equal({"Update Complete - Run SecureChat"}, asked)
        Assert.Equal("2.0.0.0", FileVersionInfo.GetVersionInfo(Path.Combine(folder, "SecureChat.exe")).FileVersion)
    End Sub

    <Theory>
    <InlineData("0")>
    <InlineData(Nothing)>
    Public Sub ClickToUpdate_WithABadOrMissingChecksumGivesUpAndKeepsSecureChat(ByVal checksum As String)
        File.Copy(SecureChatBuild("2.0"), Path.Combine(Published, "SecureChat-2.0.exe"), True)
        Publish("ver.txt", "2.0.0.0")
        ' "0" does not match the byte sum of the build, and Nothing leaves summ.txt out so the
        ' server answers 404.
        Publish("summ.txt", checksum)
        Publish("downlinks/Links.txt", "http://updates.example/SecureChat-2.0.exe" & vbCrLf)
        form.Show()
        Button().PerformClick()
        ' Stops on either outcome, so a wrong one shows up at the asserts below instead of after
        ' the full timeout.
        PumpUntil(Function() form.IsDisposed OrElse Button().Text = "Unable to Update - Exit", 60)
        Assert.Empty(asked)
        Assert.Equal("Unable to Update - Exit", Button().Text)
        ' No SecureChat.upd may remain, and SecureChat.exe must still hold the 1.0 build byte for
        ' byte.
        Assert.False(File.Exists(Path.Combine(folder, "SecureChat.upd")))
        Assert.Equal(File.ReadAllBytes(SecureChatBuild("1.0")), File.ReadAllBytes(Path.Combine(folder, "SecureChat.exe")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing the timer stops it, so it answers no boxes opened after this test.
        answering.Dispose()
        form.Dispose()
        If chat IsNot Nothing Then chat.Kill()
    End Sub
End Class
