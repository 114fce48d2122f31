''' <summary>
''' Runs a new MainForm as the application's main window until it is closed.
''' </summary>
Module Program
    Sub Main()
        Application.Run(New MainForm())
    End Sub
End Module
