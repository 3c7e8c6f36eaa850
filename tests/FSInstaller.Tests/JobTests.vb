Imports Microsoft.Win32

''' <summary>
''' Each test drives the installer form through its controls and checks what the user would see:
''' control state, text boxes and the exact prompts recorded by the Harness, which each Using block
''' disposes at the end.
''' </summary>
Public Class JobTests

    <Fact>
    Public Sub Open_LaysOutTheAddonsOptions()
        Using h As New Harness(False)
            ' The SCENERY_1 value carries a tag in angle brackets and a second field after the
            ' pipe. The form is expected to show only the middle text, "Harbour Lights". UNKNOWN
            ' is a key the form must get past without failing to open.
            File.WriteAllLines(Path.Combine(h.Archive, "config.dat"), {"AIRPORT=CTST", "VERSION=2.1", "ADDON_NAME=Test Field",
                "SCENERY_1=<X> Harbour Lights|Harbour", "CUSTOM_AI_1=Ferries|Ferries", "UNKNOWN=ignored"})
            Dim f = h.Open()
            ' The title is ADDON_NAME and VERSION joined by one space: "Test Field" plus " " plus
            ' "2.1".
            Assert.Equal("Test Field 2.1", f.Text)
            Assert.Equal("Harbour Lights", f.chkOptionalScenery_1.Text)
            Assert.True(f.chkOptionalScenery_1.Visible)
            ' Only options that config.dat names are shown, so scenery option 2, static aircraft 1
            ' and the lights group stay hidden.
            Assert.False(f.chkOptionalScenery_2.Visible)
            Assert.False(f.chkStaticAC_1.Visible)
            Assert.False(f.gbLights.Visible)
            Assert.True(f.chkCustomAI_1.Visible)
            Assert.Equal("Test Field", f.tbSL_Name.Text)
            ' The exe is removed after the form has opened, so the missing-simulator prompt must
            ' come from choosing P3Dv1, not from opening the form.
            File.Delete(Path.Combine(h.Sim, "P3Dv1", "Prepar3D.exe"))
            f.rbPv1.PerformClick()
            Assert.Equal({"The Installer was unable to find P3Dv1."}, h.Prompts)
        End Using
    End Sub

    <Fact>
    Public Sub PickSimulator_FindsItThroughTheRegistry_AndSwitchingBackRestoresIt()
        Using h As New Harness()
            Dim f = h.Open()
            f.rbFSX.PerformClick()
            ' With the default harness, choosing FSX fills the simulator path with no typing, as
            ' the test's name says, through the registry.
            Assert.Equal(Path.Combine(h.Sim, "FSX"), f.tbPath_FS.Text)
            ' The aircraft path is derived from the simulator path plus "\SimObjects\Airplanes".
            Assert.Equal(Path.Combine(h.Sim, "FSX") & "\SimObjects\Airplanes", f.tbPath_AC.Text)
            f.rbNew.PerformClick()
            Assert.Equal(Path.Combine(h.Sim, "FSX") & "\Addon Scenery\CZZZ Lakeview", f.tbPath_Install.Text)
            f.rbFS9.PerformClick()
            Assert.Equal(Path.Combine(h.Sim, "FS9"), f.tbPath_FS.Text)
            ' Switching to FS9 clears the mode and the install path. Switching back to FSX in the
            ' next steps restores both, without any prompt.
            Assert.False(f.rbNew.Checked)
            Assert.Equal("", f.tbPath_Install.Text)
            f.rbFSX.PerformClick()
            Assert.True(f.rbNew.Checked)
            Assert.Equal(Path.Combine(h.Sim, "FSX") & "\Addon Scenery\CZZZ Lakeview", f.tbPath_Install.Text)
            Assert.Empty(h.Prompts)
        End Using
    End Sub

    <Fact>
    Public Sub TypeSimulatorFolder_WarnsWithoutItsExe_AndAGoodOneServesTheInstall()
        Using h As New Harness()
            ' The exe is removed before opening, so choosing P3Dv1 already raises the "unable to
            ' find" prompt.
            File.Delete(Path.Combine(h.Sim, "P3Dv1", "Prepar3D.exe"))
            Dim f = h.Open()
            f.rbPv1.PerformClick()
            ' The harness's simulator root has no Prepar3D.exe, so leaving the box with it raises
            ' the warning.
            Harness.TypeAndLeave(f.tbPath_FS, h.Sim)
            Assert.Equal("The selected folder does not contain Pv1.  Please select another folder", h.Prompts.Last())
            Dim sP3D = Path.Combine(h.Sim, "P3D")
            Directory.CreateDirectory(sP3D)
            File.WriteAllText(Path.Combine(sP3D, "Prepar3D.exe"), "")
            Harness.TypeAndLeave(f.tbPath_FS, sP3D)
            f.rbNew.PerformClick()
            ' Two prompts in total: "unable to find P3Dv1" from the radio button and the folder
            ' warning. The accepted folder and New mode add none.
            Assert.Equal(2, h.Prompts.Count)
            Assert.Equal(sP3D & "\Addon Scenery\CZZZ Lakeview", f.tbPath_Install.Text)
            ' the typed simulator folder is the one an install folder may not be
            Harness.TypeAndLeave(f.tbPath_Install, sP3D)
            ' A refused install folder is cleared, so the install cannot go ahead with it.
            Assert.Equal("You may not install CZZZ Lakeview in this folder", h.Prompts.Last())
            Assert.Equal("", f.tbPath_Install.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ChooseMode_NewAsksForAFolderInUse_UpdateAsksWhichCopy()
        Using h As New Harness()
            Dim sAddons = Path.Combine(h.Sim, "FSX", "Addon Scenery")
            ' The bare "CZZZ Lakeview" folder makes New report a folder in use. Copy A and Copy B
            ' each hold the scenery .bgl, so Update finds two instances.
            Directory.CreateDirectory(Path.Combine(sAddons, "CZZZ Lakeview"))
            For Each sCopy In {"Copy A", "Copy B"}
                Directory.CreateDirectory(Path.Combine(sAddons, sCopy, "CZZZ Lakeview", "scenery"))
                File.WriteAllText(Path.Combine(sAddons, sCopy, "CZZZ Lakeview", "scenery", "AFX_CZZZ.bgl"), "")
            Next
            Dim f = h.Open()
            f.rbFSX.PerformClick()
            ' Answering No to the in-use question leaves the install path empty.
            h.Answer(DialogResult.No)
            f.rbNew.PerformClick()
            Assert.Equal("Folder ""Addon Scenery\CZZZ Lakeview"" already in use. Use it anyway?", h.Prompts(0))
            Assert.Equal("", f.tbPath_Install.Text)
            h.Answer(DialogResult.No, DialogResult.Yes)
            f.rbUpdate.PerformClick()
            Assert.StartsWith("More than one instance of CZZZ for FSX found in ", h.Prompts(2))
            ' Index 1 of the split is the text between the first two double quotes of the fourth
            ' prompt. The install path must be that folder under Addon Scenery.
            Dim sChosen = h.Prompts(3).Split(""""c)(1)
            Assert.Equal(Path.Combine(h.Sim, "FSX") & "\Addon Scenery\" & sChosen, f.tbPath_Install.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TypeInstallFolder_AsksForAFullOneForNew_AcceptsACopyToUpdate()
        Using h As New Harness()
            ' "Other" holds a copy of the scenery, so New sees a non-empty folder and Update sees
            ' an existing install.
            Dim sOther = Path.Combine(h.Sim, "FSX", "Addon Scenery", "Other")
            Directory.CreateDirectory(Path.Combine(sOther, "CZZZ Lakeview", "scenery"))
            File.WriteAllText(Path.Combine(sOther, "CZZZ Lakeview", "scenery", "AFX_CZZZ.bgl"), "")
            Dim f = h.OpenNewFsx()
            ' Cancel answers the not-empty question, and the box is cleared.
            h.Answer(DialogResult.Cancel)
            Harness.TypeAndLeave(f.tbPath_Install, f.tbPath_FS.Text & "\Addon Scenery\Other")
            Assert.Equal("Specified folder is not empty.  Continue?", h.Prompts.Last())
            Assert.Equal("", f.tbPath_Install.Text)
            f.rbUpdate.PerformClick()
            Harness.TypeAndLeave(f.tbPath_Install, f.tbPath_FS.Text & "\Addon Scenery\Other")
            ' Single confirms that Update mode accepts the same folder without adding a prompt to
            ' the earlier one.
            Assert.Single(h.Prompts)
            Assert.True(f.btnInstall.Enabled)
            ' the simulator's own Addon Scenery is refused (the check asks for fsx.exe, which Windows finds as FSX.exe)
            File.WriteAllText(Path.Combine(h.Sim, "FSX", "fsx.exe"), "")
            Harness.TypeAndLeave(f.tbPath_Install, f.tbPath_FS.Text & "\Addon Scenery")
            Assert.Equal("CZZZ must be installed in a separate folder in Addon Scenery.", h.Prompts.Last())
            Assert.Equal("", f.tbPath_Install.Text)
            ' of two copies, the one taken is the folder that holds its top folder
            Dim sCopies = f.tbPath_FS.Text & "\Addon Scenery\Copies"
            For Each sCopy In {"Copy A", "Copy B"}
                Directory.CreateDirectory(sCopies & "\" & sCopy & "\CZZZ Lakeview\scenery")
                File.WriteAllText(sCopies & "\" & sCopy & "\CZZZ Lakeview\scenery\AFX_CZZZ.bgl", "")
            Next
            ' Yes answers the question raised by finding two copies under "Copies".
            h.Answer(DialogResult.Yes)
            Harness.TypeAndLeave(f.tbPath_Install, sCopies)
            ' Either copy is accepted, because which one the installer takes is not pinned down.
            Assert.Contains(f.tbPath_Install.Text, {sCopies & "\Copy A", sCopies & "\Copy B"})
        End Using
    End Sub

    <Fact>
    Public Sub Compatibility_AsksOnlyForAnAddonNotDetected()
        Using h As New Harness()
            Dim f = h.OpenNewFsx()
            ' Choosing multiple compatibility shows the UT check box instead of the UT radio
            ' button.
            f.rbCompatibility_Multiple.PerformClick()
            Assert.True(f.chkUT.Visible)
            Assert.False(f.rbUT.Visible)
            h.Answer(DialogResult.No)
            ' No FSX\ORBX\FTX_NA folder exists yet, so ticking PNW asks. Answering No leaves it
            ' unticked.
            Harness.Click(f.chkPNW)
            Assert.StartsWith("ORBX FTX NA not found.", h.Prompts.Single())
            Assert.False(f.chkPNW.Checked)
            ' The key is written to the machine's real registry, so the Finally block removes it
            ' even when an assertion fails.
            Const UT_KEY As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall\Ultimate Terrain X - Canada"
            Registry.LocalMachine.CreateSubKey(UT_KEY).Close()
            Try
                Directory.CreateDirectory(Path.Combine(h.Sim, "FSX", "ORBX", "FTX_NA"))
                ' The mode is chosen again after the UT key and the FTX_NA folder exist. After
                ' that, neither tick adds a prompt, and Single still counts only the earlier one.
                f.rbCompatibility_Multiple.PerformClick()
                Harness.Click(f.chkUT)
                Harness.Click(f.chkPNW)
                Assert.Single(h.Prompts)
                Assert.True(f.chkUT.Checked And f.chkPNW.Checked)
            Finally
                Registry.LocalMachine.DeleteSubKey(UT_KEY)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Options_StaticAircraftGivesWayToItsAISet_AndTaggedOptionsToTheirSimulator()
        Using h As New Harness()
            Dim f = h.OpenNewFsx()
            Assert.True(f.chkStaticAC_1.Enabled)
            ' Ticking custom AI set 1 disables static aircraft 1, and unticking it enables it
            ' again.
            Harness.Click(f.chkCustomAI_1)
            Assert.False(f.chkStaticAC_1.Enabled)
            Harness.Click(f.chkCustomAI_1)
            Assert.True(f.chkStaticAC_1.Enabled)
            ' Optional scenery 4 stays disabled under FSX and becomes enabled once FS9 and New are
            ' chosen.
            Assert.False(f.chkOptionalScenery_4.Enabled)
            f.rbFS9.PerformClick()
            f.rbNew.PerformClick()
            Assert.True(f.chkOptionalScenery_4.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CustomAI_HTAICessnasWarnOnce()
        Using h As New Harness()
            Dim f = h.OpenNewFsx()
            ' Three clicks tick, untick and tick again. The HTAI warning must appear only on the
            ' first tick.
            Harness.Click(f.chkCustomAI_3)
            Harness.Click(f.chkCustomAI_3)
            Harness.Click(f.chkCustomAI_3)
            Assert.Single(h.PromptsWith("requires the HTAI Cessnas Single-Props package"))
        End Using
    End Sub

    <Fact>
    Public Sub AircraftFolder_OffersToCreateIt_AndWarnsOnceOfAircraftAlreadyThere()
        Using h As New Harness()
            ' An existing "CZZZ Floatplanes" under Airplanes is what raises the "already exist"
            ' warning later.
            Directory.CreateDirectory(Path.Combine(h.Sim, "FSX", "SimObjects", "Airplanes", "CZZZ Floatplanes"))
            Dim f = h.OpenNewFsx()
            Harness.Click(f.chkCustomAI_1)
            Dim sNew = Path.Combine(h.Sim, "FSX", "SimObjects", "CZZZ")
            ' Yes answers the offer to create the missing aircraft folder. The folder must then
            ' exist, and installing aircraft must be ticked.
            h.Answer(DialogResult.Yes)
            Harness.TypeAndLeave(f.tbPath_AC, sNew)
            Assert.Equal("The specified aircraft folder does not exist.  Should it be created?", h.Prompts(0))
            Assert.True(Directory.Exists(sNew))
            Assert.True(f.chkInstallACs.Checked)
            Assert.StartsWith("One or more custom AI aircraft for this airport already exist in ""Airplanes""", h.Prompts(1))
            ' Unticking and ticking again keeps the count at 2, so the existing-aircraft warning
            ' is given only once.
            Harness.Click(f.chkInstallACs)
            Harness.Click(f.chkInstallACs)
            Assert.Equal(2, h.Prompts.Count)
        End Using
        ' an archive aircraft folder with a short name is looked for under that name alone
        Using h As New Harness()
            ' With only a short-named "Cub" folder in the archive, the one-click tick leaves
            ' install aircraft checked and raises no prompt.
            Directory.CreateDirectory(Path.Combine(h.Archive, "AI", "Floatplanes", "Aircraft", "Cub"))
            Dim f = h.OpenNewFsx()
            Harness.Click(f.chkCustomAI_1)
            Harness.Click(f.chkInstallACs)
            Assert.True(f.chkInstallACs.Checked)
            Assert.Empty(h.Prompts)
        End Using
    End Sub

    <Fact>
    Public Sub SceneryLibrary_UpdateTicksBackup_AndInstallingWithoutOneAsksFirst()
        Using h As New Harness()
            Dim f = h.OpenNewFsx()
            ' The first click leaves backup unticked, and the second click turns it back on.
            ' Updating the library is what ticks the backup.
            Harness.Click(f.chkSL_Update)
            Assert.False(f.chkSL_Backup.Checked)
            Harness.Click(f.chkSL_Update)
            Assert.True(f.chkSL_Backup.Checked)
            ' Backup is unticked so that clicking Install asks the "are you sure" question.
            Harness.Click(f.chkSL_Backup)
            ' GNU find lists every file under the simulator folder with its size and modification
            ' time. An identical listing afterwards shows the install changed no file there.
            Dim sBefore = Harness.Run("find", """" & h.Sim & """ -type f -printf ""%p %s %T@\n""")
            h.Answer(DialogResult.Yes, DialogResult.No)
            f.btnInstall.PerformClick()
            Assert.Equal("Are you sure you don't want to back up your Scenery Library?", h.Prompts.Last())
            Assert.Equal(sBefore, Harness.Run("find", """" & h.Sim & """ -type f -printf ""%p %s %T@\n"""))
        End Using
    End Sub

    <Fact>
    Public Sub Install_StopsWhenTheFolderCannotBeWritten()
        Using h As New Harness()
            Dim f = h.OpenNewFsx()
            ' A file sitting at the install path means the folder cannot be created.
            File.WriteAllText(f.tbPath_Install.Text, "a file where the install folder is to be made")
            f.btnInstall.PerformClick()
            Assert.StartsWith("Unable to access """ & f.tbPath_Install.Text & """ or one of its sub-folders.", h.Prompts.Single())
            File.Delete(f.tbPath_Install.Text)
            ' Prompts are cleared so that Single checks only the second attempt.
            h.Prompts.Clear()
            Directory.CreateDirectory(f.tbPath_Install.Text)
            ' Here the folder exists, but a file takes the name the write test needs for its
            ' folder.
            File.WriteAllText(f.tbPath_Install.Text & "/CZZZ_Install_Test", "a file where the write test makes a folder")
            f.btnInstall.PerformClick()
            Assert.StartsWith("Unable to access """ & f.tbPath_Install.Text & """ or one of its sub-folders.", h.Prompts.Single())
            ' The only entry left is the blocking file, so the failed write test leaves nothing
            ' else behind.
            Assert.Single(Directory.GetFileSystemEntries(f.tbPath_Install.Text))
        End Using
    End Sub

    <Fact>
    Public Sub EnterInAPathBox_MovesToInstall_AndValidatesTheBox()
        Using h As New Harness()
            Dim f = h.OpenNewFsx()
            f.Activate()
            f.tbPath_AC.Focus()
            f.tbPath_AC.Text = Path.Combine(h.Sim, "Missing")
            h.Answer(DialogResult.No)
            ' OnKeyDown is protected, so reflection delivers an Enter key to the text box without
            ' a real keyboard.
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.tbPath_AC, {New KeyEventArgs(Keys.Enter)})
            ' Pending messages are processed so that the focus change and the validation have
            ' happened before the asserts.
            Application.DoEvents()
            Assert.True(f.btnInstall.Focused)
            ' No declines creating the missing aircraft folder. The single prompt shows that Enter
            ' validated the box.
            Assert.Equal({"The specified aircraft folder does not exist.  Should it be created?"}, h.Prompts)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveMipmaps_StartsTheInstalledKillMipmaps()
        Using h As New Harness()
            Dim sList = Path.Combine(InstallTests.NewFsxInstall(h, DialogResult.Yes), "KillMipmaps.txt")
            Dim dtUntil = Date.Now.AddSeconds(30)
            ' The list file appears only once the started KillMipmaps has run, so the test polls
            ' every 100 ms for up to 30 seconds.
            Do Until File.Exists(sList) OrElse Date.Now > dtUntil
                Threading.Thread.Sleep(100)
            Loop
            ' The extra pause gives KillMipmaps time to finish writing the list before it is read.
            Threading.Thread.Sleep(300)
            Assert.Contains("CZZZ Lakeview/texture/CZZZ_Ground.dds", File.ReadAllText(sList))
        End Using
    End Sub

    <Fact>
    Public Sub Close_DeletesWhatContentsTxtLists()
        Using h As New Harness()
            For Each sFile In {"Installer.exe", "DotNetZip.dll"}
                ' The installer and its zip library are copied into the archive, so the form runs
                ' from that folder as its working directory.
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sFile), Path.Combine(h.Archive, sFile))
            Next
            ' The csharp shell builds the form, closes it after one second with a WinForms timer
            ' and runs it on its own message loop in a separate process.
            Dim sScript = "var f = new FS_Installer.FS_Installer(); var t = new System.Windows.Forms.Timer(); t.Interval = 1000; " &
                          "t.Tick += (s, e) => f.Close(); t.Start(); System.Windows.Forms.Application.Run(f);"
            Dim p = Process.Start(New ProcessStartInfo("csharp", "-r:System.Windows.Forms -r:Installer.exe -e """ & sScript & """") With {.UseShellExecute = False, .WorkingDirectory = h.Archive})
            Assert.True(p.WaitForExit(60000))
            ' Or checks each name as either a file or a folder. The name is passed as the message,
            ' so a failure shows which entry survived.
            For Each sGone In {"FS9", "AI", "Optional Scenery", "config.dat", "Contents.txt", "KillMipmaps.exe", "halo.bmp"}
                Assert.False(File.Exists(Path.Combine(h.Archive, sGone)) Or Directory.Exists(Path.Combine(h.Archive, sGone)), sGone)
            Next
            ' The installer, its library, the EULA and the manual must remain after the form
            ' closes.
            For Each sKept In {"Installer.exe", "DotNetZip.dll", "EULA.txt", "CZZZ Lakeview User Manual.pdf"}
                Assert.True(File.Exists(Path.Combine(h.Archive, sKept)), sKept)
            Next
        End Using
    End Sub

End Class
