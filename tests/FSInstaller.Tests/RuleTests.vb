Imports System.Reflection

''' <summary>
''' These tests call the form's rules one at a time, some through the Harness by name and some
''' through members called directly on the form.
''' </summary>
Public Class RuleTests

    ''' <summary>
    ''' Writes a non-public instance field of the form by name, so a rule can be tested without
    ''' going through the controls.
    ''' </summary>
    Private Shared Sub SetField(h As Harness, sName As String, value As Object)
        GetType(FS_Installer.FS_Installer).GetField(sName, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(h.Form, value)
    End Sub

    <Fact>
    Public Sub SceneryLibrary_DeletesEveryEntryUnderAFolder_AndAddsTheNextNumbers()
        Using h As New Harness(False)
            Dim f = h.Open()
            f.rbFSX.PerformClick()
            Dim sFSX = Path.Combine(h.Sim, "FSX")
            Dim sLibrary = Path.Combine(h.FsxProfile, "scenery.cfg")
            ' The areas are out of numeric order. Lake appears twice: once with a relative Local
            ' and once with an absolute Local, both under Addon Scenery\Lake.
            File.WriteAllText(sLibrary, String.Join(vbCrLf, {"[General]", "Title=FSX World Scenery", "",
                "[Area.001]", "Title=Default Terrain", "Local=Scenery\World", "Layer=1", "",
                "[Area.010]", "Title=Lake", "Local=Addon Scenery\Lake\Main", "Layer=12", "",
                "[Area.011]", "Title=Lake UT", "Local=" & sFSX & "\Addon Scenery\Lake\Compatibility Files\UT", "Layer=13", "",
                "[Area.004]", "Title=Other", "Local=Addon Scenery\Other", "Layer=40", ""}))
            ' Both Lake entries must go, whether their Local is relative or absolute, while
            ' Default Terrain and Other stay.
            Assert.Equal(1, h.Invoke("SceneryLibrary", sFSX & "\Addon Scenery\Lake", False, "", True, False))
            Dim sAfter = File.ReadAllText(sLibrary)
            Assert.DoesNotContain("Lake", sAfter)
            ' Removing sections must not leave runs of blank lines behind.
            Assert.DoesNotContain(vbCrLf & vbCrLf & vbCrLf & vbCrLf, sAfter)
            Assert.Contains("Layer=1" & vbCrLf & vbCrLf, sAfter)
            Assert.EndsWith("[Area.004]" & vbCrLf & "Title=Other" & vbCrLf & "Local=Addon Scenery\Other" & vbCrLf & "Layer=40" & vbCrLf, sAfter)
            Assert.Equal(1, h.Invoke("SceneryLibrary", sFSX & "\Addon Scenery\New", True, "New", False, False))
            ' The new area is numbered one above the highest remaining number (004 becomes 005).
            ' Its layer is one above the highest layer (40 becomes 41), and it is appended at the
            ' end.
            Assert.EndsWith(vbCrLf & "[Area.005]" & vbCrLf & "Title=New" & vbCrLf & "Local=Addon Scenery\New" & vbCrLf & "Active=FALSE" & vbCrLf & "Required=FALSE" & vbCrLf & "Layer=41" & vbCrLf, File.ReadAllText(sLibrary))
        End Using
    End Sub

    <Fact>
    Public Sub IfForThisVersion_ReadsTheVersionTag()
        Using h As New Harness(False)
            h.Form = New FS_Installer.FS_Installer()
            SetField(h, "sVer", "FSX")
            ' An untagged option is for every simulator, and a "<9X>" tag also counts for FSX. An
            ' empty option, or an empty sVer, gives False.
            Assert.True(CBool(h.Invoke("IfForThisVersion", "Marina|Marina")))
            Assert.True(CBool(h.Invoke("IfForThisVersion", "<9X> Piers|Piers")))
            Assert.False(CBool(h.Invoke("IfForThisVersion", "")))
            SetField(h, "sVer", "")
            Assert.False(CBool(h.Invoke("IfForThisVersion", "Marina|Marina")))
        End Using
    End Sub

    <Fact>
    Public Sub EnableDisable_RenamesToAndFromXxx()
        Using h As New Harness(False)
            h.Form = New FS_Installer.FS_Installer()
            Dim sFile = Path.Combine(h.Root, "Trees.bgl")
            File.WriteAllText(sFile, "new")
            File.WriteAllText(sFile & ".xxx", "stale")
            ' Disabling overwrites the stale .xxx, which then holds the new content "new".
            h.Invoke("EnableDisable", sFile, True, False)
            Assert.False(File.Exists(sFile))
            Assert.Equal("new", File.ReadAllText(sFile & ".xxx"))
            h.Invoke("EnableDisable", sFile, True, True)
            Assert.True(File.Exists(sFile))
            h.Invoke("EnableDisable", sFile, False, False)
            Assert.True(File.Exists(sFile))
            h.Invoke("EnableDisable", sFile, False, True)
            Assert.True(File.Exists(sFile & ".xxx"))
            File.WriteAllText(sFile, "enabled")
            ' With an enabled file already present, re-enabling keeps that file's content and
            ' leaves the .xxx in place.
            h.Invoke("ReEnableFile", sFile & ".xxx")
            Assert.Equal("enabled", File.ReadAllText(sFile))
            Assert.True(File.Exists(sFile & ".xxx"))
        End Using
    End Sub

    <Fact>
    Public Sub UnzipFile_ExtractsOnlyInsideTheFolder()
        Using h As New Harness(False)
            h.Form = New FS_Installer.FS_Installer()
            Dim sZip = Path.Combine(h.Root, "Boats.zip")
            Using zip As New Ionic.Zip.ZipFile()
                zip.AddEntry("Boats/Boat_CZZZ.bgl", "boat")
                ' The "../" entry points outside the extraction folder, and the expected return of
                ' 1 counts only the entry kept inside it.
                zip.AddEntry("../Escaped.bgl", "out")
                zip.Save(sZip)
            End Using
            Dim sUnzip = Path.Combine(h.Root, "Unzip")
            Assert.Equal(1, h.Form.UnzipFile(sZip, sUnzip, False))
            Assert.Equal("boat", File.ReadAllText(Path.Combine(sUnzip, "Boats", "Boat_CZZZ.bgl")))
            ' the entry that climbs out is skipped, not extracted under another name
            Assert.False(File.Exists(Path.Combine(h.Root, "Escaped.bgl")) Or File.Exists(Path.Combine(sUnzip, "Escaped.bgl")))
        End Using
    End Sub

    <Fact>
    Public Sub MoveFolder_KeepsEachSubfolderUnderItsOwnName()
        Using h As New Harness(False)
            h.Form = New FS_Installer.FS_Installer()
            Dim sSource = Path.Combine(h.Root, "Old")
            Dim sDest = Path.Combine(h.Root, "New")
            For Each sSub In {"scenery", "texture"}
                Directory.CreateDirectory(Path.Combine(sSource, sSub))
                File.WriteAllText(Path.Combine(sSource, sSub, "x.txt"), sSub)
            Next
            Directory.CreateDirectory(sDest)
            ' Both subfolders must arrive in the destination under their own names, with their
            ' contents intact.
            h.Form.MoveFolder(sSource, sDest)
            Assert.Equal("scenery", File.ReadAllText(Path.Combine(sDest, "scenery", "x.txt")))
            Assert.Equal("texture", File.ReadAllText(Path.Combine(sDest, "texture", "x.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub WriteTextFile_KeepsAUtf16FileUtf16()
        Using h As New Harness(False)
            h.Form = New FS_Installer.FS_Installer()
            Dim sFile = Path.Combine(h.Root, "scenery.cfg")
            ' Encoding.Unicode writes UTF-16 little-endian with a two-byte byte order mark.
            File.WriteAllText(sFile, "[General]" & vbCrLf, Text.Encoding.Unicode)
            Assert.True(h.Form.WriteTextFile(sFile, "[Area.002]", True, Nothing))
            ' The size is 2 bytes of byte order mark plus 2 bytes per character: 9 + 2 + 10 = 21
            ' characters give 44 bytes. The appended text follows the existing text with no
            ' separator.
            Assert.Equal(2 + 2 * ("[General]" & vbCrLf & "[Area.002]").Length, New FileInfo(sFile).Length)
            Assert.Equal("[General]" & vbCrLf & "[Area.002]", File.ReadAllText(sFile, Text.Encoding.Unicode))
        End Using
    End Sub

    <Fact>
    Public Sub GetAircraftTopFolders_ReadsTheMainSimObjectPaths()
        Using h As New Harness(False)
            ' SimObjectPaths.2 continues the main section. The entry after the "[Other]" header
            ' belongs to another section and must not be read.
            File.AppendAllText(Path.Combine(h.FsxProfile, "FSX.cfg"),
                               "SimObjectPaths.2=/opt/Fleet" & vbCrLf & "[Other]" & vbCrLf & "SimObjectPaths.3=Ignored" & vbCrLf)
            Dim f = h.Open()
            f.rbFSX.PerformClick()
            Dim listFolders As New List(Of String)
            Assert.Equal(1, f.GetAircraftTopFolders(listFolders))
            Dim sFSX = Path.Combine(h.Sim, "FSX")
            ' The two SimObjects folders resolve under the FSX folder, and the absolute /opt/Fleet
            ' is kept as written.
            Assert.Equal({sFSX & "\SimObjects\Airplanes", sFSX & "\SimObjects\Rotorcraft", "/opt/Fleet"}, listFolders)
        End Using
    End Sub

End Class
