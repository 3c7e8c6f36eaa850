''' <summary>
''' The startup loader: runs the installer form from the archive folder the program is started in.
''' </summary>
Module Startup

    Sub Main()
        Application.Run(New FS_Installer)
    End Sub

End Module
