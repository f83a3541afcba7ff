' Stand-in for the chat program that sChat starts and the updater replaces: a window, nothing more.
Module SecureChat
    Sub Main()
        Application.Run(New Form With {.Text = "SecureChat"})
    End Sub
End Module
