' Runs the add-on installation when the Install button is clicked. It builds every target folder
' from the two path boxes and the selected version, moves any existing installation into a backup
' folder, copies base and optional files, calls the compatibility, misc and AI steps, and can add
' Scenery Library entries. The folder strings are shared fields set at the start of
' btnInstall_Click, so InitializeFolder, InstallBaseFiles, InstallOptionalItems, OptionalItem and
' EnableDisable rely on that handler running first. Optional items are switched off by disabling
' files rather than deleting them, and EnableDisable decides for each file whether to disable or
' re-enable it. If something fails before the install steps finish, the Finally block restores the
' backup unless this is a new install.
Imports System.IO
Partial Public Class FS_Installer
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Drives the whole install. bRestore stays True until every install step has returned, so any
    ''' exception thrown before then makes the Finally block roll back to the backup. bSL_Created
    ''' records that Scenery Library work has begun, so an IOException is then blamed on the library
    ''' rather than the install folder. Error text is collected in sMsg and shown once from the
    ''' Finally block.
    ''' </summary>
    Private Sub btnInstall_Click(sender As System.Object, e As System.EventArgs) Handles btnInstall.Click

        Dim sMsg As String
        Dim bSL_Created, bRestore As Boolean

        Close_KillMipmaps()

        sMsg = ""
        bSL_Created = False
        bRestore = True

        sFolder_Install = tbPath_Install.Text
        ' Only VER_FS9 keeps its own value. Any other version, such as VER_PV1 or VER_PV2,
        ' installs from the VER_FSX archive folder and uses the VER_FSX elevation file name, while
        ' sVer keeps the exact choice for later version tests.
        If sVer = VER_FS9 Then
            sVer_Install = VER_FS9
        Else
            sVer_Install = VER_FSX
        End If

        ' An empty path box aborts silently, before any folder is created or backed up.
        If sFolder_Install = "" Then
            Exit Sub
        End If

        Try
            If Not My.Computer.FileSystem.DirectoryExists(sFolder_Install) Then
                My.Computer.FileSystem.CreateDirectory(sFolder_Install)
            End If

            ' The following folders are shared fields read by the install helpers, so they must
            ' all be set before any helper runs.
            sTopFolder = TOPFOLDER

            sFolder_Compatibility = sFolder_Install & "\" & "Compatibility Files"

            ' Source folder for this version inside the extracted archive. All install
            ' destinations below are built from sFolder_Install instead.
            sFolder_Unique = sFolder_Archive & "\" & sVer_Install
            sFolder_Main = sFolder_Install & "\" & sTopFolder

            sFolder_Main_Scenery = sFolder_Main & "\scenery"
            sFolder_Main_Texture = sFolder_Main & "\texture"
            sFolder_Landclass = sFolder_Install & "\" & AIRPORT & " Landclass"
            sFolder_OptionalScenery = sFolder_Install & "\" & "Optional Scenery"
            ' The backup folder sits inside the install folder itself, which is why
            ' InitializeFolder skips it when it moves the existing top-level folders.
            sFolder_bak = sFolder_Install & "\" & AIRPORT & "Install_bak"

            sFolder_FS = tbPath_FS.Text
            ' The simulator's world scenery folder, where the elevation adjustment file is placed
            ' and from which old copies are removed.
            sFolder_SWS = sFolder_FS & "\" & "Scenery" & "\World" & "\scenery"

            CheckPrivileges()

            ' If the user declines, nothing is installed and execution falls through to clearing
            ' sMsg and deleting any backup folder.
            If ConfirmInstall() Then

                My.Forms.ProgressBar.NewProgressBar(pbMax, "Installing " & ADDON_NAME, ProgressBarStyle.Continuous)

                'Backup current installation, if it exists.  Otherwise, create backup folder
                InitializeFolder()

                'Install base files
                Call InstallBaseFiles()

                'Install Compatibility Files
                Call InstallCompatibilityFiles()

                'Install optional items
                Call InstallOptionalItems()

                'Misc files
                Call InstallMiscFiles()

                ' Last of the file-copying steps. An exception from any of them skips straight to
                ' the handlers with bRestore still True, so the previous version is restored.
                Call InstallAI()

                'Scenery Library Entries
                If chkSL_Update.Checked And chkSL_Update.Enabled Then

                    ' Set before the first library call, so an IOException raised from here on is
                    ' reported as a Scenery Library problem.
                    bSL_Created = True

                    If chkSL_Backup.Enabled And chkSL_Backup.Checked Then
                        ' The library file located by FindSceneryLibrary is backed up only when
                        ' that option is both checked and enabled.
                        BackupFile(FindSceneryLibrary())
                    End If

                    ' Called on the install folder before any entry is added; its return value is
                    ' not checked.
                    SceneryLibrary(sFolder_Install, False, "", True, False)

                    ' A SceneryLibrary call counts as failed when it returns zero or less. The
                    ' checkbox tests use AndAlso, so an unchecked product adds no entry. The plain
                    ' Or operators still evaluate every operand, so all selected entries are
                    ' attempted even after one fails. The main entry on the last line is attempted
                    ' whether or not multiple compatibility folders were chosen. For example, with
                    ' Multiple selected and only chkUT checked, the calls go to Default, then UT,
                    ' then sFolder_Main.
                    If (rbCompatibility_Multiple.Checked AndAlso
                        (SceneryLibrary((sFolder_Compatibility & "\Default"), True, "Enable for Default (" & tbSL_Name.Text & ")", False, True) <= 0 Or
                        (chkUT.Checked AndAlso SceneryLibrary((sFolder_Compatibility & "\UT"), True, "Enable for UT (" & tbSL_Name.Text & ")", False, False) <= 0) Or
                        (chkPNW.Checked AndAlso SceneryLibrary((sFolder_Compatibility & "\PNW"), True, "Enable for ORBX PNW (" & tbSL_Name.Text & ")", False, False) <= 0) Or
                        (chkVanPlus.Checked AndAlso SceneryLibrary((sFolder_Compatibility & "\VanPlus"), True, "Enable for VanPlus (" & tbSL_Name.Text & ")", False, False) <= 0) Or
                        (chkVicPlus.Checked AndAlso SceneryLibrary((sFolder_Compatibility & "\VicPlus"), True, "Enable for VicPlus (" & tbSL_Name.Text & ")", False, False) <= 0) Or
                        (chkBCRoads.Checked AndAlso SceneryLibrary((sFolder_Compatibility & "\BCRoads"), True, "Enable for BC Roads (" & tbSL_Name.Text & ")", False, False) <= 0) Or
                        (chkEVI.Checked AndAlso SceneryLibrary((sFolder_Compatibility & "\EVI Shorelines"), True, "Enable for EVI Shorelines (" & tbSL_Name.Text & ")", False, False) <= 0))) Or
                        (SceneryLibrary(sFolder_Main, True, tbSL_Name.Text, False, True) <= 0) Then
                        ' A library failure neither aborts nor rolls back the install; it only
                        ' adds this sentence to the success message.
                        sMsg = "However, the installer was unable to create one or more Scenery Library entries."
                    End If

                ElseIf rbCompatibility_Multiple.Checked Then
                    ' With library updating off but separate compatibility folders chosen, the
                    ' user is reminded to add those entries by hand.
                    sMsg = "However, don't forget to create/enable Scenery Library entries for the compatibility files."
                End If

                My.Forms.ProgressBar.CloseProgressBar()

                ' From here the install counts as complete, and later failures no longer restore
                ' the previous version.
                bRestore = False

                'If CYYJ, installing FSX/Pv1 and has Vic+/VanPlus version alreay installed
                If bCYYJ AndAlso bInstalled_VicPlus_V7 Then
                    ' The cleanup offer is made only for VER_FSX and VER_PV1 installs, and only
                    ' when bInstalled_VicPlus_V7 was set earlier.
                    If (sVer = VER_FSX) Or (sVer = VER_PV1) Then
                        Dim sFolder_VicPlus_Scenery As String
                        ' At least one CVX_CYYJ_Flatten.bgl anywhere under that package's top
                        ' folder is taken as the sign that it still carries its own CYYJ files.
                        If My.Computer.FileSystem.GetFiles(sPath_Installed_VicPlus_V7 & "\" & TOPFOLDER_VICPLUS,
                                                            FileIO.SearchOption.SearchAllSubDirectories, "CVX_CYYJ_Flatten.bgl").Count > 0 Then
                            If MsgBox("Victoria+ FX Ver. 7 still contains an earlier version of CYYJ. This may unnecessarily consume system resources.  Would you like that version of CYYJ deleted from Vic+?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                sFolder_VicPlus_Scenery = sPath_Installed_VicPlus_V7 & "\" & TOPFOLDER_VICPLUS & "\scenery"
                                ' The CYYJ files are deleted first, then the archive's update
                                ' files are copied into the same scenery folder.
                                DeleteCYYJFromVicPlus(sFolder_VicPlus_Scenery, sPath_Installed_VicPlus_V7)
                                CopyFiles(sFolder_Archive & "Other\FSX\VicPlus FSX Updates\scenery", sFolder_VicPlus_Scenery, "", False)
                                MsgBox("CYYJ deleted from Victoria+ FSX")
                            End If
                        End If

                    End If
                End If

                ' The success text goes in front of any Scenery Library warning collected above,
                ' and the same dialog asks whether to remove mipmaps.
                sMsg = ADDON_NAME & " for " & sVer_Name & " has been installed succesfully. " & sMsg & vbCrLf & vbCrLf & "All installed textures are mipmapped. This may lead to a less-than-ideal display of certain items, in particluar, ground polys and, in some cases, also static aircraft.  (But, be aware that mixing mipped and non-mipped - other than for ground polys - may result in the ""blurries"" on some systems, particularly with FS9.  Should this happen, simply re-install without deleting mipmaps or restore the mipmapped textures from the Mipmaps Backup folder)" & vbCrLf & vbCrLf & "Would you like to remove mipmaps from some or all textures?"

                If MsgBox(sMsg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' KillMipmaps.exe is run from the install folder. The process is started
                    ' without waiting, so the handler finishes while it runs, and a launch failure
                    ' only shows a message.
                    Dim processKillMipmaps As New Process()
                    Try
                        processKillMipmaps.StartInfo.FileName = sFolder_Install & "\KillMipmaps.exe"
                        processKillMipmaps.StartInfo.UseShellExecute = False
                        processKillMipmaps.StartInfo.RedirectStandardOutput = False
                        processKillMipmaps.Start()
                    Catch ex As Exception
                        MsgBox("Unable to remove mipmaps" & vbCrLf & vbCrLf & ex.Message)
                    End Try
                End If

            End If

            ' Reached on success and on a declined confirmation. Clearing sMsg stops the Finally
            ' block from showing a second message, and the backup folder is then deleted.
            sMsg = ""
            bRestore = False

            'Delete backup
            DeleteFolder(sFolder_bak, False)

        Catch ex As IOException
            ' The message names the Scenery Library if the failure came after library work
            ' started, and the install folder otherwise.
            Dim sMsg2 As String
            If bSL_Created Then
                sMsg2 = "the Scenery Library"
            Else
                sMsg2 = """" & sFolder_Install & """ or one of its sub-folders"
            End If
            sMsg = "Unable to access " & sMsg2 & "." & vbCrLf & vbCrLf & "(This error is often due to one of the files/folders being open on your desktop or Flight Simulator running. If so, please close it/them and click ""Install"" again.  Or, sometimes it is caused by FlightSim ""forgetting"" to unlock a file.  If that's the case, a re-start of your computer may help.)" & vbCrLf & vbCrLf & "Windows error message : " & ex.Message
        Catch ex As UnauthorizedAccessException
            ' UnauthorizedAccessException is not an IOException, so without this clause it would
            ' fall through to the generic handler.
            sMsg = "You do not have sufficient privileges to run this installer.  Please log on as administrator."
        Catch ex As Exception
            ' Any other exception is reported as a missing archive file, with the exception text
            ' appended.
            sMsg = "One or more installation files are missing.  Please download the archive file again." & vbCrLf & vbCrLf & ex.Message
        Finally
            ' Closes the progress bar on every path, because an exception can leave it open.
            My.Forms.ProgressBar.CloseProgressBar()

            ' bRestore is still True only when an exception escaped before the install steps
            ' finished.
            If bRestore Then
                bRestore = False
                ' A new install has no previous version to restore, but its backup folder is still
                ' removed.
                If Not rbNew.Checked Then
                    RestorePrevious()
                    sMsg = sMsg & vbCrLf & vbCrLf & "The previous version of " & AIRPORT & " has been restored."
                End If

                'Delete backup
                DeleteFolder(sFolder_bak, False)
            End If

            ' sMsg is empty after a successful run, so only errors reach this final dialog.
            If sMsg <> "" Then
                MsgBox(sMsg)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Removes CYYJ scenery from the package folder passed in. Several patterns, such as gp_*.bgl,
    ''' obj_*.bgl and lib_*.bgl, match every file with that prefix in the scenery folder, not only
    ''' CYYJ ones. The caller copies the archive's update files into that folder right afterwards.
    ''' The two folders removed at the end sit under sFolder_VicPlus, not under its scenery folder.
    ''' </summary>
    Private Sub DeleteCYYJFromVicPlus(sFolder_VicPlus_Scenery As String, sFolder_VicPlus As String)
        DeleteFiles(sFolder_VicPlus_Scenery, "0_Def*Excludes_x.bgl")
        DeleteFiles(sFolder_VicPlus_Scenery, "CVX_CYYJ_*.bgl")
        DeleteFile(sFolder_VicPlus_Scenery & "\" & "AFX_CYYJ Victoria International.bgl")
        DeleteFile(sFolder_VicPlus_Scenery & "\" & "1_CYYJ_Approaches.bgl")
        DeleteFile(sFolder_VicPlus_Scenery & "\" & "Sidney_W.bgl")
        DeleteFile(sFolder_VicPlus_Scenery & "\" & "facility_CAP5.bgl")
        DeleteFiles(sFolder_VicPlus_Scenery, "ADE_CYYJ_*.bgl")
        DeleteFiles(sFolder_VicPlus_Scenery, "gp_*.bgl")
        DeleteFiles(sFolder_VicPlus_Scenery, "gi_*.bgl")
        DeleteFiles(sFolder_VicPlus_Scenery, "obj_*.bgl")
        DeleteFiles(sFolder_VicPlus_Scenery, "lib_*.bgl")
        DeleteFiles(sFolder_VicPlus_Scenery, "FBP_*.bgl")
        DeleteFiles(sFolder_VicPlus_Scenery, "Terminal - *Wall_FSX.bgl")
        DeleteFiles(sFolder_VicPlus_Scenery, "VFC *Fence_FSX.bgl")
        DeleteFile(sFolder_VicPlus_Scenery & "\Hedge-27_FSX.bgl")
        DeleteFiles(sFolder_VicPlus_Scenery, "CCGS_Laurier*.bgl")

        DeleteFolder(sFolder_VicPlus & "\" & "CYYJ Compatability Files", False)
        DeleteFolder(sFolder_VicPlus & "\" & "CYYJ Optional Scenery", False)
    End Sub

    ''' <summary>
    ''' Moves an existing installation into sFolder_bak, or only creates sFolder_bak for a fresh
    ''' install. The test uses sFolder_Main, so an install folder without the add-on's top folder
    ''' counts as fresh even if it holds other files.
    ''' </summary>
    Private Sub InitializeFolder()
        If My.Computer.FileSystem.DirectoryExists(sFolder_Main) Then
            My.Forms.ProgressBar.UpdateProgressBar(-1, -1, "Backing-up current installation")

            For Each dir As String In My.Computer.FileSystem.GetDirectories(sFolder_Install,
                FileIO.SearchOption.SearchTopLevelOnly)

                ' Slashes are normalised before comparing, so the backup folder, which lives
                ' inside sFolder_Install, is neither copied into itself nor deleted.
                If Not dir.Replace("/", "\").Equals(sFolder_bak.Replace("/", "\")) Then
                    CopyFolder(dir, sFolder_bak & "\" & Path.GetFileName(dir), True)
                    DeleteFolder(dir, True)
                End If
            Next

            ' Top-level files are moved as well, so only the backup folder is left in the install
            ' folder.
            For Each s As String In My.Computer.FileSystem.GetFiles(sFolder_Install, FileIO.SearchOption.SearchTopLevelOnly)
                CopyFileToFolder(s, sFolder_bak, True)
                DeleteFile(s)
            Next

            CopyFolder(sFolder_Install & "\AI", sFolder_bak & "\AI", False)

            ' The current version's elevation file is backed up under SWS. Then both that file and
            ' the older elevation_adjustment name are deleted from the world scenery folder, so
            ' InstallBaseFiles can place a fresh copy.
            CopyFileToFolder(sFolder_SWS & "\" & "ElevAdjust_" & AIRPORT & "_" & sVer_Install & ".bgl", sFolder_bak & "\SWS", False)
            DeleteFile(sFolder_SWS & "\" & AIRPORT & "_elevation_adjustment.bgl")
            DeleteFile(sFolder_SWS & "\" & "ElevAdjust_" & AIRPORT & "_" & sVer_Install & ".bgl")

        Else
            My.Computer.FileSystem.CreateDirectory(sFolder_bak)
        End If

        ' Runs in both branches. Any traffic*.bgl files in the backed-up scenery are copied into
        ' the new scenery folder, so a traffic file from the previous install survives the
        ' reinstall.
        CopyFiles(sFolder_bak & "\" & sTopFolder & "\scenery", sFolder_Main_Scenery, "traffic*.bgl", False)

        My.Forms.ProgressBar.IncProgressBar(1)
    End Sub

    ''' <summary>
    ''' Copies the version's scenery, textures and effects, the listed static aircraft, the
    ''' elevation file, FS9 landclass and the compatibility files, then applies the PV2 changes.
    ''' Order matters for PV2: the base files must be in place before specific ones are deleted and
    ''' the PV2 overlay is copied over them.
    ''' </summary>
    Private Sub InstallBaseFiles()
        Dim iPos As Integer
        Dim aStaticAC() As String
        Dim sACVer, sStaticAC As String

        My.Forms.ProgressBar.UpdateProgressBar(-1, -1, "Installing base files")

        CopyFolder(sFolder_Unique & "\" & AIRPORT & "\" & "scenery", sFolder_Main_Scenery, False)
        My.Forms.ProgressBar.IncProgressBar(1)

        CopyFolder(sFolder_Unique & "\" & AIRPORT & "\" & "texture", sFolder_Main_Texture, False)
        My.Forms.ProgressBar.IncProgressBar(1)

        CopyFolder(sFolder_Unique & "\Effects", sFolder_FS & "\" & "Effects", False)

        ' STATIC_AC_0 is a comma-separated list. An entry "AB|Folder" installs Static Aircraft
        ' (SAMM)\Folder only when the last character of sVer_Install is A or B. An entry without
        ' "|" gives iPos = -1, so sACVer is empty and Substring(0) keeps the whole entry as the
        ' folder name, installing it for every version.
        If STATIC_AC_0 <> "" Then
            aStaticAC = Split(STATIC_AC_0, ",")

            For Each sStaticAC In aStaticAC
                iPos = sStaticAC.IndexOf("|")
                If iPos >= 0 Then
                    sACVer = sStaticAC.Substring(0, iPos).Trim
                Else
                    sACVer = ""
                End If
                If sACVer = "" OrElse sACVer.IndexOf(sVer_Install.Substring(sVer_Install.Length - 1)) >= 0 Then
                    InstallFilesInFolder("Static Aircraft (SAMM)\" & sStaticAC.Substring(iPos + 1).Trim,
                                         True, True, False)
                End If

            Next
        End If

        ' Goes into the world scenery folder, the same place InitializeFolder backed it up from.
        CopyFileToFolder(sFolder_Unique & "\" & "ElevAdjust_" & AIRPORT & "_" & sVer_Install & ".bgl", sFolder_FS & "\Scenery\World\scenery", False)


        ' Landclass is installed only for VER_FS9.
        If sVer_Install = VER_FS9 Then
            CopyFolder(sFolder_Unique & "\Landclass", sFolder_Landclass, False)
        End If

        CopyFolder(sFolder_Unique & "\Compatibility Files", sFolder_Compatibility, False)

        ' This tests sVer, not sVer_Install, because PV2 installs from the VER_FSX archive folder
        ' and then gets these changes on top.
        If sVer = VER_PV2 Then

            ' These base files are deleted for PV2. Each PV2 overlay folder below is copied only
            ' if it exists in the archive, and it can replace or add files in the installed
            ' folders.
            DeleteFile(sFolder_Main_Scenery & "\lib_Misc.bgl")
            DeleteFiles(sFolder_Main_Scenery, "ADE_*(*Lights)*.bgl")
            DeleteFiles(sFolder_Main_Scenery, "*_AFLT_*.bgl")

            If FolderExists(sFolder_Archive & "\PV2" & "\" & AIRPORT & "\scenery", False) Then
                CopyFolder(sFolder_Archive & "\PV2" & "\" & AIRPORT & "\scenery", sFolder_Main_Scenery, False)
            End If
            If FolderExists(sFolder_Archive & "\PV2" & "\" & AIRPORT & "\texture", False) Then
                CopyFolder(sFolder_Archive & "\PV2" & "\" & AIRPORT & "\texture", sFolder_Main_Texture, False)
            End If

            If FolderExists(sFolder_Archive & "\PV2" & "\Compatibility Files", False) Then
                CopyFolder(sFolder_Archive & "\PV2" & "\Compatibility Files", sFolder_Install & "\Compatibility Files", False)
            End If
            If FolderExists(sFolder_Archive & "\PV2" & "\Effects", False) Then
                CopyFolder(sFolder_Archive & "\PV2" & "\Effects", sFolder_FS & "\Effects", False)
            End If
        End If

        My.Forms.ProgressBar.IncProgressBar(1)
    End Sub

    ''' <summary>
    ''' Applies the light choice, then each optional scenery and static aircraft item in a fixed
    ''' order. The items are chained through bSuccess, so the first item that returns False stops
    ''' all remaining items, and their progress steps are skipped.
    ''' </summary>
    Private Sub InstallOptionalItems()
        Dim bSuccess As Boolean

        ' Only ADE_ files whose name contains "Custom" or "Stock" are touched. Stock lights
        ' disable the custom file and both AFLT object files. Custom lights disable the stock
        ' file; otherwise the stock file is re-enabled.
        If CUSTOM_LIGHTS Then
            For Each sFile As String In My.Computer.FileSystem.GetFiles(sFolder_Main_Scenery, FileIO.SearchOption.SearchTopLevelOnly)
                If GetLastPathElement(sFile).StartsWith("ADE_", StringComparison.OrdinalIgnoreCase) Then
                    If GetLastPathElement(sFile).IndexOf("Custom", StringComparison.OrdinalIgnoreCase) > 0 Then
                        If rbLights_Stock.Checked Then
                            ' Choosing stock lights also disables the two AFLT object files, which
                            ' are named here directly.
                            DisableFile(sFile)

                            DisableFile(sFolder_Main_Scenery & "\obj_AFLT_Approaches.bgl")
                            DisableFile(sFolder_Main_Scenery & "\obj_AFLT_Thresholds.bgl")
                        End If
                    ElseIf GetLastPathElement(sFile).IndexOf("Stock", StringComparison.OrdinalIgnoreCase) > 0 Then
                        If rbLights_Custom.Checked Then
                            DisableFile(sFile)
                        Else
                            ReEnableFile(sFile)
                        End If
                    End If
                End If
            Next
        End If

        bSuccess = OptionalItem(SCENERY_1, chkOptionalScenery_1.Checked, chkOptionalScenery_1.Enabled, False)
        If bSuccess Then
            bSuccess = OptionalItem(SCENERY_2, chkOptionalScenery_2.Checked, chkOptionalScenery_2.Enabled, False)
        End If
        If bSuccess Then
            bSuccess = OptionalItem(SCENERY_3, chkOptionalScenery_3.Checked, chkOptionalScenery_3.Enabled, False)
        End If
        If bSuccess Then
            bSuccess = OptionalItem(SCENERY_4, chkOptionalScenery_4.Checked, chkOptionalScenery_4.Enabled, False)
        End If
        If bSuccess Then
            bSuccess = OptionalItem(SCENERY_5, chkOptionalScenery_5.Checked, chkOptionalScenery_5.Enabled, False)
        End If
        If bSuccess Then
            bSuccess = OptionalItem(SCENERY_6, chkOptionalScenery_6.Checked, chkOptionalScenery_6.Enabled, False)
        End If
        If bSuccess Then
            bSuccess = OptionalItem(SCENERY_7, chkOptionalScenery_7.Checked, chkOptionalScenery_7.Enabled, False)
        End If
        If bSuccess Then
            bSuccess = OptionalItem(SCENERY_8, chkOptionalScenery_8.Checked, chkOptionalScenery_8.Enabled, False)
        End If

        If bSuccess Then
            ' Static aircraft items pass True, so their entries get the Static Aircraft (SAMM)\
            ' prefix.
            bSuccess = OptionalItem(STATIC_AC_1, chkStaticAC_1.Checked, chkStaticAC_1.Enabled, True)
        End If
        If bSuccess Then
            bSuccess = OptionalItem(STATIC_AC_2, chkStaticAC_2.Checked, chkStaticAC_2.Enabled, True)
        End If
        If bSuccess Then
            bSuccess = OptionalItem(STATIC_AC_3, chkStaticAC_3.Checked, chkStaticAC_3.Enabled, True)
        End If
        If bSuccess Then
            bSuccess = OptionalItem(STATIC_AC_4, chkStaticAC_4.Checked, chkStaticAC_4.Enabled, True)
        End If
        If bSuccess Then
            bSuccess = OptionalItem(STATIC_AC_5, chkStaticAC_5.Checked, chkStaticAC_5.Enabled, True)
        End If
        If bSuccess Then
            bSuccess = OptionalItem(STATIC_AC_6, chkStaticAC_6.Checked, chkStaticAC_6.Enabled, True)
        End If
    End Sub

    ''' <summary>
    ''' Installs, enables or disables the files of one optional item described by a definition
    ''' string. Returns False only when a .zip could not be found or extracted, and then it exits
    ''' before advancing the progress bar. A string without "|" only advances the bar and returns
    ''' True.
    ''' </summary>
    Private Function OptionalItem(sScenery As String, bChecked As Boolean, bEnabled As Boolean, bStaticAC As Boolean) As Boolean
        Dim bSaveFiles, bSuccess As Boolean
        Dim iPos As Integer
        Dim aFiles(0) As String

        bSuccess = True

        ' An option counts as selected only when its checkbox is both checked and enabled. Files
        ' are installed when the option is selected or when Save All is ticked. For example, Save
        ' All on with the option unchecked gives bSaveFiles True and bChecked False, so the files
        ' are installed and their .bgl files are disabled.
        bChecked = bChecked And bEnabled
        bSaveFiles = bChecked Or chkSaveAll.Checked

        If sScenery.IndexOf("|") >= 0 Then
            Dim aFiles2() As String = Split(sScenery, "|")
            ' Group 0, before the first "|", is skipped. Groups 1 to 3 are processed, with the
            ' Exit For at a > 2 stopping after the third. Each group is a comma-separated list of
            ' items.
            For a As Integer = 1 To aFiles2.Count - 1
                aFiles = Split(aFiles2(a), ",")
                For Each sItem As String In aFiles
                    ' IfForThisVersion receives the raw item, with leading spaces and any "<...>"
                    ' prefix. Both are removed only after it passes, so " <x> File.bgl" becomes
                    ' "File.bgl".
                    If IfForThisVersion(sItem) Then

                        sItem = sItem.Trim
                        If sItem.StartsWith("<") Then
                            sItem = sItem.Substring(sItem.IndexOf(">") + 1).Trim
                        End If
                        If bStaticAC Then
                            sItem = "Static Aircraft (SAMM)\" & sItem
                        End If
                        If sItem.EndsWith(".bgl", StringComparison.OrdinalIgnoreCase) Then
                            ' A wildcard item matches by prefix. "obj_Foo*.bgl" has iPos 7, which
                            ' gives the pattern "obj_Foo_*.bgl". That pattern is searched through
                            ' the whole install folder, but only files under the main scenery or
                            ' compatibility folders are changed.
                            iPos = sItem.IndexOf("*")
                            If iPos < 0 Then
                                Call EnableDisable(sFolder_Main_Scenery & "\" & sItem, bSaveFiles, bChecked)
                            Else
                                For Each sFile As String In My.Computer.FileSystem.GetFiles(sFolder_Install,
                                    FileIO.SearchOption.SearchAllSubDirectories, sItem.Substring(0, iPos) & "_*.bgl")
                                    If sFile.Replace("/", "\").StartsWith(sFolder_Main_Scenery.Replace("/", "\"), StringComparison.OrdinalIgnoreCase) OrElse
                                        sFile.Replace("/", "\").StartsWith(sFolder_Compatibility.Replace("/", "\"), StringComparison.OrdinalIgnoreCase) Then
                                        EnableDisable(sFile, bSaveFiles, bChecked)
                                    End If
                                Next
                            End If
                        ElseIf sItem.EndsWith(".zip", StringComparison.OrdinalIgnoreCase) Then

                            ' Zip items are extracted only when files are being installed, so a
                            ' zip listed in a later group is ignored.
                            If bSaveFiles Then
                                ' Unzip is a relative path, resolved against the process's working
                                ' directory. It is cleared first so that files from an earlier
                                ' archive are not installed again.
                                DeleteFolder("Unzip", False)

                                sItem = "Optional Scenery" & "\" & sItem
                                ' The version folder is tried before the common archive folder. A
                                ' missing archive, or an UnzipFile result of 0 or less, makes the
                                ' whole item fail.
                                If FileExists(sFolder_Unique & "\" & sItem, False) Then
                                    bSuccess = UnzipFile(sFolder_Unique & "\" & sItem, "Unzip", True) > 0
                                ElseIf FileExists(sFolder_Archive & "\" & sItem, False) Then
                                    bSuccess = UnzipFile(sFolder_Archive & "\" & sItem, "Unzip", True) > 0
                                Else
                                    bSuccess = False
                                End If
                                If bSuccess Then
                                    Call InstallFilesInFolder("Unzip", bSaveFiles, bChecked, True)
                                Else
                                    ' Returns False and skips the progress step, and the caller
                                    ' then stops processing further items.
                                    Exit Function
                                End If
                            End If

                        ElseIf bSaveFiles Then
                            ' Plain items without a backslash are taken from Optional Scenery.
                            ' Items with one, including static aircraft items, are used as given.
                            If Not sItem.Contains("\") Then
                                sItem = "Optional Scenery" & "\" & sItem
                            End If
                            Call InstallFilesInFolder(sItem, bSaveFiles, bChecked, False)
                        End If
                    End If
                Next
                ' After the first group, bSaveFiles is False. Zip and folder items are then
                ' skipped, and .bgl items are touched only when the option is selected.
                bSaveFiles = False

                If a > 2 Then Exit For
            Next
        End If

        My.Forms.ProgressBar.IncProgressBar(1)

        Return bSuccess
    End Function

    ''' <summary>
    ''' Disabling works through a companion name with ".xxx" appended, so a disabled file is looked
    ''' for as sPath &amp; ".xxx".
    ''' </summary>
    Private Sub EnableDisable(sPath As String, bInstall As Boolean, bChecked As Boolean)
        ' bInstall True means the item's files were just installed. A selected item has any
        ' disabled copy re-enabled, and an unselected item has its file disabled.
        If bInstall Then
            If bChecked Then
                'Item checked and selected for install ==> Enable
                If FileExists(sPath & ".xxx", False) Then ReEnableFile(sPath)
            Else
                'Item unchecked and selected for install ==> Disable
                If FileExists(sPath, False) Then DisableFile(sPath)
            End If
        Else
            ' Without installation, an unselected item is left alone. A selected item's file is
            ' disabled if it is present, and otherwise re-enabled from its .xxx copy.
            If bChecked Then
                If FileExists(sPath, False) Then
                    DisableFile(sPath)
                ElseIf FileExists(sPath & ".xxx", False) Then
                    ReEnableFile(sPath)
                End If
            End If
        End If
    End Sub

End Class
