Public Class InstallTests

    ''' <summary>Picks FSX and New, ticks the first AI set, and installs, answering the mipmap question.</summary>
    Friend Shared Function NewFsxInstall(h As Harness, Optional removeMipmaps As DialogResult = DialogResult.No) As String
        Dim f = h.OpenNewFsx()
        ' Only the first AI set is ticked, so the other sets stay unticked;
        ' NewInstall_LandsFilesAndOneLibraryEntry relies on this when it checks for a disabled
        ' traffic file.
        Harness.Click(f.chkCustomAI_1)
        ' The answers are used in prompt order: the first prompt gets Yes and the mipmap question
        ' gets removeMipmaps. Any later prompt gets OK from the harness.
        h.Answer(DialogResult.Yes, removeMipmaps)
        f.btnInstall.PerformClick()
        ' The returned folder is the install folder, and the scenery itself sits one level deeper
        ' in a second "CZZZ Lakeview" folder.
        Return Path.Combine(h.Sim, "FSX", "Addon Scenery", "CZZZ Lakeview")
    End Function

    <Fact>
    Public Sub NewInstall_LandsFilesAndOneLibraryEntry()
        Using h As New Harness()
            ' a static aircraft that keeps its .bgl in a scenery subfolder
            Directory.CreateDirectory(Path.Combine(h.Archive, "Static Aircraft (SAMM)", "Gliders", "scenery"))
            ' An empty file is enough, because only whether the file exists is checked.
            File.WriteAllText(Path.Combine(h.Archive, "Static Aircraft (SAMM)", "Gliders", "scenery", "Gliders_CZZZ.bgl"), "")
            ' The line ends with vbLf and gives a name and a folder separated by "|"; the list
            ' below expects the .bgl from that folder's scenery subfolder to land directly in the
            ' install's scenery folder.
            File.AppendAllText(Path.Combine(h.Archive, "config.dat"), "STATIC_AC_2=Gliders|Gliders" & vbLf)
            Dim sInstall = NewFsxInstall(h)
            ' Two prompts means the queued Yes and the mipmap question; any extra prompt fails
            ' this count.
            Assert.Equal(2, h.Prompts.Count)
            ' The paths are relative to the install folder (Sim/FSX/Addon Scenery/CZZZ Lakeview),
            ' so "../../" reaches Sim/FSX, where the Effects and Scenery/World files land.
            For Each sFile In {"CZZZ Lakeview/scenery/AFX_CZZZ.bgl", "CZZZ Lakeview/texture/CZZZ_Ground.dds",
                               "CZZZ Lakeview/scenery/CZZZ_Shoreline_Default.bgl", "Compatibility Files/UT/scenery/CZZZ_Shoreline_UT.bgl",
                               "CZZZ Lakeview/scenery/Traffic_CZZZ_Floatplanes_FSX.bgl", "CZZZ Lakeview/scenery/Vehicles_CZZZ.bgl",
                               "CZZZ Lakeview/scenery/Marina_CZZZ.bgl", "CZZZ Lakeview/texture/Marina_Docks.bmp",
                               "CZZZ Lakeview/scenery/Boathouse_CZZZ.bgl", "CZZZ Lakeview/texture/Boathouse.bmp",
                               "CZZZ Lakeview/scenery/Pier_CZZZ.bgl", "CZZZ Lakeview/texture/Pier_Planks.bmp",
                               "CZZZ Lakeview/scenery/Gliders_CZZZ.bgl",
                               "EULA.txt", "halo.bmp", "KillMipmaps.exe", "config.dat", "CZZZ Lakeview User Manual.pdf",
                               "../../Effects/fx_CZZZ_beacon.fx", "../../Effects/fx_CZZZ_windsock.fx",
                               "../../Scenery/World/scenery/ElevAdjust_CZZZ_FSX.bgl"}
                Assert.True(File.Exists(Path.Combine(sInstall, sFile)), sFile)
            Next
            Dim sLibrary = File.ReadAllText(Path.Combine(h.FsxProfile, "scenery.cfg"))
            ' The whole block must appear with CRLF line ends, numbered Area.003 with Layer=3, and
            ' with Local pointing at the nested scenery folder.
            Assert.Contains(vbCrLf & "[Area.003]" & vbCrLf & "Title=CZZZ Lakeview" & vbCrLf & "Local=Addon Scenery\CZZZ Lakeview\CZZZ Lakeview" & vbCrLf & "Active=TRUE" & vbCrLf & "Required=FALSE" & vbCrLf & "Layer=3" & vbCrLf, sLibrary)
            Assert.True(File.Exists(Path.Combine(h.FsxProfile, "scenery.cfg.bak")))
            ' the unticked AI set's traffic file is copied disabled
            Assert.True(File.Exists(Path.Combine(sInstall, "CZZZ Lakeview/scenery/Traffic_CZZZ_Floatplanes_Summer_FSX.bgl.xxx")))
            ' The disabled copy must be the only copy; the enabled name must not exist as well.
            Assert.False(File.Exists(Path.Combine(sInstall, "CZZZ Lakeview/scenery/Traffic_CZZZ_Floatplanes_Summer_FSX.bgl")))
        End Using
    End Sub

    <Fact>
    Public Sub NewInstallForP3Dv2_TakesItsStockLightsAndPV2Files()
        Using h As New Harness()
            ' an optional item given with a path, with a PV2 folder beside it
            Dim sDock = Path.Combine(h.Archive, "Optional Scenery", "Dock")
            Directory.CreateDirectory(Path.Combine(sDock, "FSX"))
            Directory.CreateDirectory(Path.Combine(sDock, "PV2"))
            File.WriteAllText(Path.Combine(sDock, "FSX", "Dock_Planks.bgl"), "")
            File.WriteAllText(Path.Combine(sDock, "PV2", "Dock_Lit.bgl"), "")
            ' The entry points at the FSX subfolder, yet for P3Dv2 only the PV2 folder beside it
            ' should be used (see the assertion on Dock_Planks.bgl below).
            File.AppendAllText(Path.Combine(h.Archive, "config.dat"), "SCENERY_7=Dock|Optional Scenery\Dock\FSX" & vbLf)
            Dim f = h.Open()
            f.rbPv2.PerformClick()
            Dim sP3D = Path.Combine(h.Sim, "P3Dv2")
            Assert.Equal(sP3D, f.tbPath_FS.Text)
            f.rbNew.PerformClick()
            ' A new P3Dv2 install starts with stock lights chosen, which is why the custom lights
            ' file is expected only with .xxx.
            Assert.True(f.rbLights_Stock.Checked)
            h.Answer(DialogResult.Yes, DialogResult.No)
            f.btnInstall.PerformClick()
            Dim sScenery = Path.Combine(sP3D, "Addon Scenery", "CZZZ Lakeview", "CZZZ Lakeview", "scenery")
            For Each sFile In {"ADE_CZZZ_Custom_Lights.bgl.xxx", "ADE_CZZZ_Stock_Lights.bgl", "Dock_Lit.bgl", "Boathouse_CZZZ.bgl"}
                Assert.True(File.Exists(Path.Combine(sScenery, sFile)), sFile)
            Next
            Assert.False(File.Exists(Path.Combine(sScenery, "Dock_Planks.bgl")))
            ' The "PV2" text in the copied contents shows that the PV2 variants of these archive
            ' files were used instead of the FSX ones.
            Assert.Contains("PV2", File.ReadAllText(Path.Combine(sScenery, "AFX_CZZZ.bgl")))
            Assert.Contains("PV2", File.ReadAllText(Path.Combine(sP3D, "Effects", "fx_CZZZ_beacon.fx")))
            Dim sLibrary = File.ReadAllText(Path.Combine(h.Sim, "AppData", "Roaming", "Lockheed Martin", "Prepar3d v2", "scenery.cfg"))
            ' Splitting on the Local line and skipping the first piece leaves one piece per
            ' occurrence, so Single means exactly one library entry.
            Assert.Single(Split(sLibrary, "Local=Addon Scenery\CZZZ Lakeview\CZZZ Lakeview").Skip(1))
        End Using
    End Sub

    <Fact>
    Public Sub NewInstallForP3Dv1_AddsItsLibraryEntry()
        Using h As New Harness()
            Dim f = h.Open()
            f.rbPv1.PerformClick()
            f.rbNew.PerformClick()
            ' The expected path is joined with "\", as the form builds it, not by Path.Combine.
            Assert.Equal(Path.Combine(h.Sim, "P3Dv1") & "\Addon Scenery\CZZZ Lakeview", f.tbPath_Install.Text)
            h.Answer(DialogResult.Yes, DialogResult.No)
            f.btnInstall.PerformClick()
            Assert.Contains("Local=Addon Scenery\CZZZ Lakeview\CZZZ Lakeview", File.ReadAllText(Path.Combine(h.Sim, "AppData", "Roaming", "Lockheed Martin", "Prepar3d", "scenery.cfg")))
        End Using
    End Sub

    <Fact>
    Public Sub CYYJOverVictoriaPlus_YesDeletesItsCopyThere_AndCopiesTheUpdates()
        Const VICPLUS_KEY As String = "HKEY_LOCAL_MACHINE\Software\Microsoft\Windows\CurrentVersion\Uninstall\VicPlusFSX_is1"
        Using h As New Harness()
            Dim sVicPlus = Path.Combine(h.Sim, "VicPlus", "FSAddon", "VictoriaPlus", "VicPlus Higher Priority", "scenery")
            Directory.CreateDirectory(sVicPlus)
            For Each sFile In {"CVX_CYYJ_Flatten.bgl", "ADE_CYYJ_Taxiways.bgl", "Victoria_Harbour.bgl"}
                File.WriteAllText(Path.Combine(sVicPlus, sFile), "Vic+")
            Next
            Dim sUpdates = Path.Combine(h.Archive, "Other", "FSX", "VicPlus FSX Updates", "scenery")
            Directory.CreateDirectory(sUpdates)
            File.WriteAllText(Path.Combine(sUpdates, "obj_CYYJ_Update.bgl"), "update")
            File.AppendAllText(Path.Combine(h.Archive, "config.dat"), "AIRPORT=CYYJ" & vbLf)
            ' The trailing "/" on InstallLocation lets the installer append folder names directly.
            Microsoft.Win32.Registry.SetValue(VICPLUS_KEY, "InstallLocation", Path.Combine(h.Sim, "VicPlus") & "/")
            Try
                Dim f = h.OpenNewFsx()
                ' There are four answers in prompt order; the second Yes accepts deleting CYYJ
                ' from Vic+.
                h.Answer(DialogResult.Yes, DialogResult.Yes, DialogResult.OK, DialogResult.No)
                f.btnInstall.PerformClick()
                Assert.Single(h.PromptsWith("Would you like that version of CYYJ deleted from Vic+?"))
                ' The two CYYJ files are gone, the unrelated file stays and the update file is
                ' added; the ordinal sort makes the result independent of GetFiles order.
                Assert.Equal({"Victoria_Harbour.bgl", "obj_CYYJ_Update.bgl"}, Directory.GetFiles(sVicPlus).Select(Function(s) Path.GetFileName(s)).OrderBy(Function(s) s, StringComparer.Ordinal))
            Finally
                ' The key is removed after everything before it, so later tests never find Vic+
                ' installed; Substring drops the "HKEY_LOCAL_MACHINE\" hive prefix.
                Microsoft.Win32.Registry.LocalMachine.DeleteSubKey(VICPLUS_KEY.Substring(VICPLUS_KEY.IndexOf("\") + 1))
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Update_FindsTheInstallAndKeepsOneLibraryEntry()
        Using h As New Harness()
            Dim sScenery = Path.Combine(NewFsxInstall(h), "CZZZ Lakeview", "scenery")
            ' the mask traffic*.bgl is case-sensitive here
            File.WriteAllText(Path.Combine(sScenery, "traffic_CZZZ_Earlier.bgl"), "kept")
            Dim f = h.Form
            ' Choosing Update must find the install made above on its own.
            f.rbUpdate.PerformClick()
            Assert.EndsWith("FSX\Addon Scenery\CZZZ Lakeview", f.tbPath_Install.Text)
            ' Unticking optional scenery 3 is what leaves Trees_CZZZ.bgl disabled as .xxx.
            Harness.Click(f.chkOptionalScenery_3)
            Harness.Click(f.chkSaveAll)
            h.Answer(DialogResult.Yes, DialogResult.No)
            f.btnInstall.PerformClick()
            ' Four prompts means two from the first install and two from the update.
            Assert.Equal(4, h.Prompts.Count)
            Assert.True(File.Exists(Path.Combine(sScenery, "Trees_CZZZ.bgl.xxx")))
            Assert.False(File.Exists(Path.Combine(sScenery, "Trees_CZZZ.bgl")))
            Assert.True(File.Exists(Path.Combine(sScenery, "AFX_CZZZ.bgl")))
            Assert.Equal("kept", File.ReadAllText(Path.Combine(sScenery, "traffic_CZZZ_Earlier.bgl")))
            Dim sLibrary = File.ReadAllText(Path.Combine(h.FsxProfile, "scenery.cfg"))
            Assert.Single(Split(sLibrary, "Local=Addon Scenery\CZZZ Lakeview\CZZZ Lakeview").Skip(1))
            ' After a successful update, no CZZZInstall_bak folder may remain in Addon Scenery.
            Assert.False(Directory.Exists(Path.Combine(sScenery, "..", "..", "CZZZInstall_bak")))
        End Using
    End Sub

    <Fact>
    Public Sub Update_FailingPartWay_RestoresThePreviousCopy()
        Using h As New Harness()
            Dim sScenery = Path.Combine(NewFsxInstall(h), "CZZZ Lakeview", "scenery")
            File.WriteAllText(Path.Combine(sScenery, "Old_CZZZ.bgl"), "from the earlier install")
            ' a file stands where the installer looks for an AI set's folder
            Directory.Delete(Path.Combine(h.Archive, "AI", "Club Cessnas"), True)
            ' A file with the same name as the set's folder makes the update fail partway through.
            File.WriteAllText(Path.Combine(h.Archive, "AI", "Club Cessnas"), "not a folder")
            Dim f = h.Form
            f.rbUpdate.PerformClick()
            ' Only the first prompt is answered here; the harness answers OK to the error message
            ' that follows.
            h.Answer(DialogResult.Yes)
            f.btnInstall.PerformClick()
            Assert.StartsWith("Unable to access """, h.Prompts.Last())
            Assert.EndsWith("The previous version of CZZZ has been restored.", h.Prompts.Last())
            ' Both the extra file and a file from the first install must be back after the
            ' restore.
            Assert.True(File.Exists(Path.Combine(sScenery, "Old_CZZZ.bgl")))
            Assert.True(File.Exists(Path.Combine(sScenery, "Traffic_CZZZ_Floatplanes_FSX.bgl")))
        End Using
    End Sub

    <Fact>
    Public Sub DuplicateAISets_Warn_AndNoInstallsNothing()
        Using h As New Harness()
            Dim f = h.OpenNewFsx()
            Harness.Click(f.chkCustomAI_1)
            Harness.Click(f.chkCustomAI_2)
            ' Answering No to the duplicate warning must stop the install.
            h.Answer(DialogResult.No)
            f.btnInstall.PerformClick()
            Assert.Single(h.PromptsWith("two or more sets of AI that essentially duplicate each other (variations of ""Floatplanes"")"))
            ' GetFiles throws on a missing folder, so this passes only if the install folder
            ' exists and is empty.
            Assert.Empty(Directory.GetFiles(f.tbPath_Install.Text, "*", SearchOption.AllDirectories))
        End Using
    End Sub

End Class
