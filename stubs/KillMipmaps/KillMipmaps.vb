' Stand-in for the add-on archive's mipmap tool (KillMipmaps.exe), which can't be had here. Started
' from the install folder with no arguments, it writes the list of .bmp and .dds texture files under
' its own folder to KillMipmaps.txt beside itself, so that a run can be seen, changes no texture, and
' exits.
Module KillMipmaps

    Sub Main()
        ' the installer starts it by a path joined with "\", which Mono's own base folder does not split
        Dim sExe As String = Reflection.Assembly.GetEntryAssembly().Location
        Dim sFolder As String = sExe.Substring(0, sExe.LastIndexOfAny({"\"c, "/"c}))
        Dim listTextures As New List(Of String)

        listTextures.AddRange(IO.Directory.GetFiles(sFolder, "*.bmp", IO.SearchOption.AllDirectories))
        listTextures.AddRange(IO.Directory.GetFiles(sFolder, "*.dds", IO.SearchOption.AllDirectories))
        IO.File.WriteAllLines(IO.Path.Combine(sFolder, "KillMipmaps.txt"), listTextures)
    End Sub

End Module
