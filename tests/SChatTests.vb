Imports Microsoft.Win32

''' <summary>
''' Each xUnit test gets a new instance, so every test starts from a fresh empty current folder, a
''' new sChat form, and a registry whose Products key Dispose removes at the end.
''' </summary>
Public Class SChatTests
    Implements IDisposable

    Private Const Products As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products"
    ''' <summary>
    ''' Initialized before the form, so the form is built while the new folder is current, and that
    ''' folder holds no SecureChat.exe unless a test writes one.
    ''' </summary>
    Private ReadOnly folder As String = NewCurrentFolder()
    Private ReadOnly form As New sChat.Form1()
    Private chat As Process

    Private Shared Sub AddProduct(ByVal displayName As String)
        ' A random GUID subkey lets several products be registered without clashing, and only the
        ' DisplayName value is set under InstallProperties.
        Registry.LocalMachine.CreateSubKey(Products & "\" & Guid.NewGuid().ToString("N") & "\InstallProperties").SetValue("DisplayName", displayName)
    End Sub

    <Fact>
    Public Sub Go_WithSkypeStartsSecureChatWithArgumentOne()
        AddProduct("Skype™ 7.40")
        Dim started As String = Path.Combine(folder, "started")
        ' The fake SecureChat.exe is a shell script that writes its arguments to the started file,
        ' so the test can see what the form passed to it.
        File.WriteAllText(Path.Combine(folder, "SecureChat.exe"), "#!/bin/sh" & vbLf & "echo ""$@"" > " & started & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(folder, "SecureChat.exe")).WaitForExit()
        form.Show()
        ' The shell redirect creates the file before echo writes to it, so the wait goes on past
        ' an existing but still empty file.
        Assert.True(PumpUntil(Function() File.Exists(started) AndAlso File.ReadAllText(started) <> ""))
        Assert.Equal("1", File.ReadAllText(started).Trim())
        Assert.Equal(0.0, form.Opacity)
    End Sub

    <Theory>
    <InlineData(Nothing)>
    <InlineData("SecureChat for Skype")>
    Public Sub Go_WithoutSkypeShowsTheNoticeUntilExit(ByVal displayName As String)
        ' The second case has a DisplayName that contains Skype, yet the form must still show the
        ' notice for it.
        If displayName IsNot Nothing Then AddProduct(displayName)
        form.Show()
        Assert.Equal(1.0, form.Opacity)
        Assert.False(Timer1().Enabled)
        CType(form.Controls("Button1"), Button).PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub TimerTick_DisposesTheFormAndLeavesSecureChatRunning(ByVal running As Boolean)
        If running Then chat = StartNativeSecureChat()
        ' A short interval makes the tick fire well inside the pump's default 30 seconds.
        Timer1().Interval = 100
        Timer1().Start()
        Assert.True(PumpUntil(Function() form.IsDisposed))
        If running Then Assert.False(chat.HasExited)
    End Sub

    Private Function Timer1() As Timer
        ' Timer1 is reached through its private _Timer1 field by reflection.
        Return CType(form.GetType().GetField("_Timer1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), Timer)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        If chat IsNot Nothing Then chat.Kill()
        ' False keeps the delete from throwing when no test added a product.
        Registry.LocalMachine.DeleteSubKeyTree(Products, False)
    End Sub
End Class
