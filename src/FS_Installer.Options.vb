' Handles the installer form's option controls: custom AI choices, the install and aircraft
' folders, compatibility add-on choices and the final confirmation. Most handlers change
' form-level state and end by calling EnableControls so the rest of the form matches.
' Per-simulator path fields are picked by whichever of rbFS9, rbFSX, rbPv1 or rbPv2 is checked.
' FindAddons refreshes the detection flags that the compatibility click handlers read before
' offering SkipCompatibility. GetACFolder starts the existing-aircraft scan in
' chkInstallACs_CheckedChanged and ACsInstalled by clearing bACInstalledMsgIssued and checking
' chkInstallACs, and ConfirmInstall returns whether the user agreed to every prompt.
Option Strict On

Imports System.IO

Partial Public Class FS_Installer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs after a custom AI box's Checked state has already changed. Checking a box looks up its
    ''' CUSTOM_AI_n set name in the HTAI_CESSNAS pipe list and warns once per set name. Names
    ''' already warned about build up in sHTAICessnas_Warning_Issued, each followed by "|".
    ''' </summary>
    Private Sub chkAI_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustomAI_1.Click, chkCustomAI_2.Click, chkCustomAI_3.Click, chkCustomAI_4.Click, chkCustomAI_5.Click, chkCustomAI_6.Click
        ' Both lists are split on entry. For example "A|B|" splits into "A", "B" and a trailing
        ' empty element, so a name appended during this call is not seen until the next click.
        Dim sHTAICessnas_Array = Split(HTAI_CESSNAS, "|")
        Dim sHTAICessnas_Warning_Issued_Array = Split(sHTAICessnas_Warning_Issued, "|")
        Dim sAI As String
        Dim bWarningIssued As Boolean

        Dim sAI_s, sAI_w As String

        bWarningIssued = False

        ' Unchecking skips the lookup and only refreshes the controls.
        If DirectCast(sender, CheckBox).Checked Then
            If sender Is chkCustomAI_1 Then
                sAI = CUSTOM_AI_1
            Else
                If sender Is chkCustomAI_2 Then
                    sAI = CUSTOM_AI_2
                Else
                    If sender Is chkCustomAI_3 Then
                        sAI = CUSTOM_AI_3
                    Else
                        If sender Is chkCustomAI_4 Then
                            sAI = CUSTOM_AI_4
                        Else
                            If sender Is chkCustomAI_5 Then
                                sAI = CUSTOM_AI_5
                            Else
                                ' Only six boxes are wired by Handles, so a sender that is not box
                                ' 1 to 5 is box 6.
                                sAI = CUSTOM_AI_6
                            End If
                        End If
                    End If
                End If
            End If

            ' the set's name, its first "|" field, as its box shows it
            sAI = Split(sAI, "|")(0).Trim

            ' This payware-list match is trimmed and case-insensitive. The warned-list match below
            ' is exact, which works because the names stored there are the already-trimmed sAI.
            For Each sAI_s In sHTAICessnas_Array
                If sAI_s.Trim.Equals(sAI, StringComparison.OrdinalIgnoreCase) Then
                    For Each sAI_w In sHTAICessnas_Warning_Issued_Array
                        If sAI_w.Equals(sAI) Then
                            bWarningIssued = True
                            Exit For
                        End If
                    Next

                    If Not bWarningIssued Then
                        MsgBox("One or more of these AI requires the HTAI Cessnas Single-Props package (payware) to be installed.  " & AIRPORT & " " & VERSION & " will install only an ""aircraft.cfg"" stub and the textures.  You must manually copy the full ""aircraft.cfg"" file, the correct ""Model"" folder (see ""aircraft.cfg"" stub) and "".air"" file from the corresponding HTAI Cessnas Single-Props ""Aircraft"" folder to the aircraft folder created by " & AIRPORT & " " & VERSION & " and update ""aircraft.cfg"" with the stub.")
                        sHTAICessnas_Warning_Issued &= sAI & "|"
                    End If

                    ' Stops at the first matching entry, so a name listed twice still produces at
                    ' most one warning per click.
                    Exit For
                End If
            Next
        End If

        Call EnableControls()
    End Sub

    ''' <summary>
    ''' The button opens a folder dialog first and then validates, while leaving the text box only
    ''' validates. An accepted path is stored in the selected simulator's install field and triggers
    ''' SetVer, FindAddons and EnableControls.
    ''' </summary>
    Private Sub btnPath_Install_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPath_Install.Click, tbPath_Install.Leave
        Dim sFolder As String = ""

        ' The browse dialog starts at the typed path or, if the box is blank, at the simulator's
        ' "Addon Scenery" folder.
        If sender Is btnPath_Install Then
            If Not tbPath_Install.Text = "" Then
                sFolder = tbPath_Install.Text
            Else
                sFolder = tbPath_FS.Text & "\Addon Scenery"
            End If

            Call ChooseFolder(tbPath_Install, sFolder, True)

        End If

        If tbPath_Install.Text <> "" Then
            ' These are exact case-insensitive equality tests against sPath_FS, so subfolders of
            ' these folders pass this check.
            If (tbPath_Install.Text.Equals(sPath_FS, StringComparison.OrdinalIgnoreCase) _
                    Or tbPath_Install.Text.Equals(sPath_FS & "\AddonScenery", StringComparison.OrdinalIgnoreCase) _
                    Or tbPath_Install.Text.Equals(sPath_FS & "\Scenery", StringComparison.OrdinalIgnoreCase)) Then
                MsgBox("You may not install " & ADDON_NAME & " in this folder")
                tbPath_Install.Text = ""
            Else
                ' The Then branch is empty on purpose: paths under the Addon Scenery folder go
                ' ahead without a prompt.
                If tbPath_Install.Text.StartsWith(sPath_FS & "\Addon Scenery", StringComparison.OrdinalIgnoreCase) Then
                Else
                    ' Cancelling keeps the typed text but stores nothing and skips SetVer,
                    ' FindAddons and EnableControls.
                    If Not MsgBox("Please confirm " & AIRPORT & VERSION & " is to be installed in other than an Addon Scenery folder", vbOKCancel) = vbOK Then Exit Sub
                End If

                ' A new install stores the typed folder directly. An update stores whatever
                ' CheckInstallFolder returns for TOPFOLDER and KEYFILE instead of the text box
                ' value.
                If rbNew.Checked Then
                    If (Not FolderEmpty(tbPath_Install.Text, False)) Then
                        ' Declining clears the box and exits before storing, so the previously
                        ' stored path for this simulator stays as it was.
                        If MsgBox("Specified folder is not empty.  Continue?", vbOKCancel) = vbCancel Then
                            tbPath_Install.Text = ""
                            Exit Sub
                        End If
                    End If

                    If rbFS9.Checked Then
                        sPath_Install_FS9 = tbPath_Install.Text
                    Else
                        If rbFSX.Checked Then
                            sPath_Install_FSX = tbPath_Install.Text
                        Else
                            If rbPv1.Checked Then
                                sPath_Install_Pv1 = tbPath_Install.Text
                            Else
                                If rbPv2.Checked Then
                                    sPath_Install_Pv2 = tbPath_Install.Text
                                End If
                            End If
                        End If
                    End If

                Else
                    If rbFS9.Checked Then
                        sPath_Install_FS9 = CheckInstallFolder(TOPFOLDER, KEYFILE)
                    Else
                        If rbFSX.Checked Then
                            sPath_Install_FSX = CheckInstallFolder(TOPFOLDER, KEYFILE)
                        Else
                            If rbPv1.Checked Then
                                sPath_Install_Pv1 = CheckInstallFolder(TOPFOLDER, KEYFILE)
                            Else
                                If rbPv2.Checked Then
                                    sPath_Install_Pv2 = CheckInstallFolder(TOPFOLDER, KEYFILE)
                                End If
                            End If
                        End If
                    End If
                End If

                ' FindAddons resets every compatibility selection, so any add-on choice made
                ' before a path change is lost.
                Call SetVer()
                Call FindAddons()
                Call EnableControls()
            End If

        Else
            ' An empty box clears only the path of the currently selected simulator.
            If rbFS9.Checked Then
                sPath_Install_FS9 = ""
            Else
                If rbFSX.Checked Then
                    sPath_Install_FSX = ""
                Else
                    If rbPv1.Checked Then
                        sPath_Install_Pv1 = ""
                    Else
                        If rbPv2.Checked Then
                            sPath_Install_Pv2 = ""
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on the browse button and when the aircraft box loses focus. The previously stored path
    ''' is read first so it can be restored if folder creation fails and so a real change can be
    ''' detected.
    ''' </summary>
    Private Sub GetACFolder(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPath_AC.Click, tbPath_AC.Leave
        Dim sFolder_Prev As String = ""

        If rbFS9.Checked Then
            sFolder_Prev = sPath_AC_FS9
        Else
            If rbFSX.Checked Then
                sFolder_Prev = sPath_AC_FSX
            Else
                If rbPv1.Checked Then
                    sFolder_Prev = sPath_AC_Pv1
                Else
                    If rbPv2.Checked Then
                        sFolder_Prev = sPath_AC_Pv2
                    End If
                End If
            End If
        End If

        If sender Is btnPath_AC Then
            Call ChooseFolder(tbPath_AC, tbPath_AC.Text, False)
        End If

        If Not tbPath_AC.Text = "" Then
            ' Answering No keeps the missing folder in the box, and it is stored below anyway.
            If Not My.Computer.FileSystem.DirectoryExists(tbPath_AC.Text) Then
                If MsgBox("The specified aircraft folder does not exist.  Should it be created?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Try
                        My.Computer.FileSystem.CreateDirectory(tbPath_AC.Text)

                    Catch ex As Exception
                        MsgBox("Unable to create folder " & tbPath_AC.Text & "." & vbCrLf & ex.Message)
                        ' Reverting to the previous path also makes the change test below see no
                        ' change.
                        tbPath_AC.Text = sFolder_Prev

                    End Try
                End If
            End If
        End If

        If Not tbPath_AC.Text = "" Then
            ' The flag is cleared before chkInstallACs is checked. If the box was unchecked, its
            ' CheckedChanged handler then rescans with the flag already reset. If it was already
            ' checked, no event is raised.
            If Not tbPath_AC.Text = sFolder_Prev Then
                bACInstalledMsgIssued = False

                chkInstallACs.Checked = True
            End If
        Else
            chkInstallACs.Checked = False
        End If

        ' The path is stored even when unchanged, which keeps the per-simulator field equal to the
        ' box.
        If rbFS9.Checked Then
            sPath_AC_FS9 = tbPath_AC.Text
        Else
            If rbFSX.Checked Then
                sPath_AC_FSX = tbPath_AC.Text
            Else
                If rbPv1.Checked Then
                    sPath_AC_Pv1 = tbPath_AC.Text
                Else
                    If rbPv2.Checked Then
                        sPath_AC_Pv2 = tbPath_AC.Text
                    End If
                End If
            End If
        End If

        Call EnableControls()
    End Sub

    ''' <summary>
    ''' Scans only when no existing-aircraft message has been shown since the flag was last cleared,
    ''' only when the box becomes checked, and only if the aircraft folder exists.
    ''' </summary>
    Private Sub chkInstallACs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInstallACs.CheckedChanged
        Dim listACTopFolders As New List(Of String)

        ' The top-folder list is built on every change, even when the scan below is skipped.
        Call GetAircraftTopFolders(listACTopFolders)

        If Not bACInstalledMsgIssued Then
            If chkInstallACs.Checked Then
                If Not tbPath_AC.Text = "" Then
                    If Me.FolderExists(tbPath_AC.Text, False) Then
                        ' The chain stops at the first category that shows a message. Because
                        ' ACsInstalled returns Not bACInstalledMsgIssued, every later call would
                        ' return False anyway, so one scan shows at most one message.
                        If ACsInstalled(CUSTOM_AI_1, chkCustomAI_1.Checked, listACTopFolders) Then
                            If ACsInstalled(CUSTOM_AI_2, chkCustomAI_2.Checked, listACTopFolders) Then
                                If ACsInstalled(CUSTOM_AI_3, chkCustomAI_3.Checked, listACTopFolders) Then
                                    If ACsInstalled(CUSTOM_AI_4, chkCustomAI_4.Checked, listACTopFolders) Then
                                        If ACsInstalled(CUSTOM_AI_5, chkCustomAI_5.Checked, listACTopFolders) Then
                                            Call ACsInstalled(CUSTOM_AI_6, chkCustomAI_6.Checked, listACTopFolders)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' sCategory is pipe-delimited, and its second field names the archive subfolder. Each aircraft
    ''' folder under that subfolder is checked against every top folder in listACTopFolders. The
    ''' first match shows one message and sets the shared flag. The result is False whenever the
    ''' flag is set, including when an earlier call set it.
    ''' </summary>
    Private Function ACsInstalled(ByVal sCategory As String, ByVal bEnable As Boolean, ByRef listACTopFolders As List(Of String)) As Boolean
        Dim sTopFolder As String
        Dim sTopFolder_n As String
        Dim sACFolder_Dir As String

        'AI\Traffic v1.0\Aircraft
        Dim sCategory_Array() As String = Split(sCategory, "|")
        Dim sFolder_Aircraft As String

        ' A category with no second field is not scanned and just returns the current flag
        ' negated.
        If sCategory_Array.Count > 1 Then
            sFolder_Aircraft = sFolder_Archive & "\AI\" & sCategory_Array(1).Trim & "\Aircraft"

            ' The scan runs when the category is selected or chkSaveAll is checked, and only if
            ' the archive folder exists.
            If (bEnable Or chkSaveAll.Checked) And FolderExists(sFolder_Aircraft, False) Then
                For Each sACFolder_Dir In My.Computer.FileSystem.GetDirectories(sFolder_Aircraft, FileIO.SearchOption.SearchTopLevelOnly)
                    For Each sTopFolder In listACTopFolders
                        ' The archive folder's name is recomputed on every pass because the
                        ' message text below reuses this variable.
                        sTopFolder_n = Path.GetFileName(sACFolder_Dir)

                        If (Not FolderExists(sTopFolder & "\" & sTopFolder_n, False)) Then
                            ' For AIRPORT "CYBL" only, when the exact name is missing, a folder
                            ' named "CYBL_" plus the archive name from its ninth character on also
                            ' counts as a match.
                            If Not (AIRPORT.Equals("CYBL") AndAlso FolderExists(sTopFolder & "\CYBL_" & sTopFolder_n.Substring(8), False)) Then
                                Continue For
                            End If
                        End If

                        ' The advice depends on where the match is: in the chosen aircraft folder
                        ' it suggests a backup, and elsewhere it suggests deletion to avoid
                        ' duplicate titles.
                        sTopFolder_n = "One or more custom AI aircraft for this airport already exist in """ & Path.GetFileName(sTopFolder) & """ "

                        If Not rbFS9.Checked Then
                            sTopFolder_n &= "and perhaps other SimObjects folders "
                        End If

                        sTopFolder_n &= "(probably from a previous installation of this airport). "

                        If sTopFolder.Equals(tbPath_AC.Text, StringComparison.OrdinalIgnoreCase) Then
                            sTopFolder_n &= "If you have mjodified them, you may wish to back them up before installing the new versions."
                        Else
                            sTopFolder_n &= "Since you have chosen to install the new versions to a different SimObjects sub-folder, you should delete these old aircraft. Otherwise, you will have duplicate AI titles and your AI may not perform as intended."
                        End If

                        MsgBox(sTopFolder_n)
                        bACInstalledMsgIssued = True

                        ' Leaves the top-folder loop, and the flag test below then leaves the
                        ' archive-folder loop.
                        Exit For
                    Next

                    If bACInstalledMsgIssued Then Exit For
                Next
            End If
        End If

        Return Not bACInstalledMsgIssued
    End Function

    ''' <summary>
    ''' Returns True when any direct subfolder of the simulator's FSAddon folder starts with
    ''' sAppName, ignoring case; for example "Foo" matches "FooBar 2". The path comes from
    ''' tbPath_FS.Text, not sPath_FS.
    ''' </summary>
    Private Function FSAddOnAppInstalled(ByVal sAppName As String) As Boolean
        Dim sAddOnFolder As String
        Dim sFolder As String

        sAddOnFolder = tbPath_FS.Text & "\FSAddon"

        If Me.FolderExists(sAddOnFolder, False) Then
            For Each sFolder In My.Computer.FileSystem.GetDirectories(sAddOnFolder, FileIO.SearchOption.SearchTopLevelOnly)
                If Path.GetFileName(sFolder).StartsWith(sAppName, StringComparison.OrdinalIgnoreCase) Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Resets every compatibility checkbox and radio button to the default choice, then refreshes
    ''' the detection flags for the selected simulator. Flags belonging to the other branch keep
    ''' their earlier values.
    ''' </summary>
    Private Sub FindAddons()
        chkUT.Checked = False
        chkPNW.Checked = False
        chkVanPlus.Checked = False
        chkVicPlus.Checked = False
        chkBCRoads.Checked = False
        chkEVI.Checked = False

        rbDefault.Checked = True

        rbUT.Checked = False
        rbPNW.Checked = False
        rbVanPlus.Checked = False
        rbVicPlus.Checked = False
        rbBCRoads.Checked = False
        rbEVI.Checked = False
        rbBCRoads_and_EVI.Checked = False

        If rbFS9.Checked Then
            bInstalled_VanPlus = FSAddOnAppInstalled("VancouverPlus")
            ' A non-empty registry value counts as installed.
            bInstalled_UT_FS9 = Not GetRegItem("Ultimate Terrain - Canada & Alaska", "", False, "", True) = ""
            ' These two searches walk the whole Addon Scenery tree, including all subfolders,
            ' looking for one file name each.
            bInstalled_BCRoads = My.Computer.FileSystem.GetFiles(tbPath_FS.Text & "\Addon Scenery", FileIO.SearchOption.SearchAllSubDirectories, "BCARTERIAL1.BGL").Count > 0
            bInstalled_EVI = My.Computer.FileSystem.GetFiles(tbPath_FS.Text & "\Addon Scenery", FileIO.SearchOption.SearchAllSubDirectories, "EVI04_VTP.bgl").Count > 0
        Else
            bInstalled_UT_FSX = Not GetRegItem("Ultimate Terrain X - Canada", "", False, "", True) = ""
            bInstalled_ORBX_PNW = My.Computer.FileSystem.DirectoryExists(tbPath_FS.Text & "\ORBX\FTX_NA")
            bInstalled_VanPlus = FSAddOnAppInstalled("VancouverPlus")

            ' The V7 flag and its path, the install location plus SUBPATH_VICPLUS, both come from
            ' one registry read, and an empty value leaves the flag False.
            sPath_Installed_VicPlus_V7 = GetRegItem("VicPlusFSX_is1", "InstallLocation", False, "", True)

            If Not sPath_Installed_VicPlus_V7 = "" Then
                sPath_Installed_VicPlus_V7 &= SUBPATH_VICPLUS
                bInstalled_VicPlus_V7 = True
            Else
                bInstalled_VicPlus_V7 = False
            End If

            bInstalled_VicPlus_V8 = Not GetRegItem("VicPlusFSX_is8", "InstallLocation", False, "", True) = ""
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the user answers No, meaning the related files should not be installed,
    ''' and callers then undo the selection.
    ''' </summary>
    Private Function SkipCompatibility(ByVal sApp As String) As Boolean
        Return (MsgBox(sApp & " not found. (It may be in a non-standard location.)" & vbCrLf & vbCrLf & _
            "If it is not installed, use of the related compatibility files may result in:" & vbCrLf & _
            "   * missing or discontinuous roads" & vbCrLf & _
            "   * discontinuous shorelines" & vbCrLf & _
            "   * mismatched terrain" & vbCrLf & _
            "   * and possibly CTD or other problems on startup of " & AIRPORT & "." & vbCrLf & vbCrLf & _
            "Install files?", vbYesNo) = vbNo)
    End Function


    ''' <summary>
    ''' Switching between single and multiple compatibility modes rebuilds the panel and then
    ''' re-detects, which clears all add-on selections.
    ''' </summary>
    Private Sub rbCompatibility_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCompatibility_Single.Click, rbCompatibility_Multiple.Click
        Call ConfigurePanel(False)
        Call FindAddons()
        Call EnableControls()
    End Sub

    ''' <summary>
    ''' Click fires after Checked has changed, so a selection is undone only if the control is now
    ''' checked and the user declines. The prompt appears only when the add-on was not detected for
    ''' sVer, and any sVer other than VER_FS9 or VER_FSX never prompts.
    ''' </summary>
    Private Sub chkUT_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUT.Click, rbUT.Click
        If ((sVer = VER_FS9 And Not bInstalled_UT_FS9) Or (sVer = VER_FSX And Not bInstalled_UT_FSX)) AndAlso SkipCompatibility("Ultimate Terrain") Then
            If sender Is chkUT And chkUT.Checked Then
                chkUT.Checked = False
            Else
                If sender Is rbUT And rbUT.Checked Then
                    rbUT.Checked = False
                End If
            End If
        End If

        Call EnableControls()
    End Sub

    ''' <summary>
    ''' Same pattern as chkUT_Clicked, using one detection flag for every simulator.
    ''' </summary>
    Private Sub chkORBX_PNW_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPNW.Click, rbPNW.Click
        If Not bInstalled_ORBX_PNW AndAlso SkipCompatibility("ORBX FTX NA") Then
            If sender Is chkPNW And chkPNW.Checked Then
                chkPNW.Checked = False
            Else
                If sender Is rbPNW And rbPNW.Checked Then
                    rbPNW.Checked = False
                End If
            End If
        End If

        Call EnableControls()
    End Sub

    ''' <summary>
    ''' Same pattern as chkUT_Clicked, with detection from FSAddOnAppInstalled.
    ''' </summary>
    Private Sub chkVanPlus_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVanPlus.Click, rbVanPlus.Click
        If Not bInstalled_VanPlus AndAlso SkipCompatibility("Vancouver+") Then
            If sender Is chkVanPlus And chkVanPlus.Checked Then
                chkVanPlus.Checked = False
            Else
                If sender Is rbVanPlus And rbVanPlus.Checked Then
                    rbVanPlus.Checked = False
                End If
            End If
        End If

        Call EnableControls()
    End Sub

    ''' <summary>
    ''' For VER_FSX and VER_PV1, either detected version flag counts as installed. No other sVer
    ''' value reaches the prompt.
    ''' </summary>
    Private Sub chkVicPlus_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVicPlus.Click, rbVicPlus.Click
        If ((sVer = VER_FS9 And Not bInstalled_VicPlus_FS9) _
                Or (sVer = VER_FSX And Not (bInstalled_VicPlus_V7 Or bInstalled_VicPlus_V8)) _
                Or (sVer = VER_PV1 And Not (bInstalled_VicPlus_V7 Or bInstalled_VicPlus_V8))) _
                AndAlso SkipCompatibility("Victoria+") Then
            If sender Is chkVicPlus And chkVicPlus.Checked Then
                chkVicPlus.Checked = False
            Else
                If sender Is rbVicPlus And rbVicPlus.Checked Then
                    rbVicPlus.Checked = False
                End If
            End If
        End If

        Call EnableControls()
    End Sub

    ''' <summary>
    ''' Same pattern as chkUT_Clicked. The flag is set only in FindAddons' rbFS9 branch.
    ''' </summary>
    Private Sub chkBCRoads_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBCRoads.Click, rbBCRoads.Click
        If Not bInstalled_BCRoads AndAlso SkipCompatibility("BC Roads") Then
            If sender Is chkBCRoads And chkBCRoads.Checked Then
                chkBCRoads.Checked = False
            Else
                If sender Is rbBCRoads And rbBCRoads.Checked Then
                    rbBCRoads.Checked = False
                End If
            End If
        End If

        Call EnableControls()
    End Sub

    ''' <summary>
    ''' Same pattern as chkUT_Clicked, again relying on the rbFS9 file search.
    ''' </summary>
    Private Sub chkEVI_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEVI.Click, rbEVI.Click
        If Not bInstalled_EVI AndAlso SkipCompatibility("EVI Shorelines") Then
            If sender Is chkEVI And chkEVI.Checked Then
                chkEVI.Checked = False
            Else
                If sender Is rbEVI And rbEVI.Checked Then
                    rbEVI.Checked = False
                End If
            End If
        End If

        Call EnableControls()
    End Sub


    ''' <summary>
    ''' These options have no rules of their own and only refresh the enabled states.
    ''' </summary>
    Private Sub chkOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOptionalScenery_1.CheckedChanged, chkOptionalScenery_2.CheckedChanged, chkOptionalScenery_3.CheckedChanged, chkOptionalScenery_4.CheckedChanged, chkOptionalScenery_5.CheckedChanged, chkOptionalScenery_6.CheckedChanged, chkOptionalScenery_7.CheckedChanged, chkOptionalScenery_8.CheckedChanged, chkStaticAC_1.CheckedChanged, chkStaticAC_2.CheckedChanged, chkStaticAC_3.CheckedChanged, chkStaticAC_4.CheckedChanged, chkStaticAC_5.CheckedChanged, chkStaticAC_6.CheckedChanged, chkSaveAll.CheckedChanged
        Call EnableControls()
    End Sub

    Private Sub chkAI_VFC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call EnableControls()
    End Sub

    ''' <summary>
    ''' The backup box follows the update box each time it changes. The user can still uncheck
    ''' backup afterwards, which ConfirmInstall questions.
    ''' </summary>
    Private Sub chkSL_Update_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSL_Update.CheckedChanged
        chkSL_Backup.Checked = chkSL_Update.Checked

        Call EnableControls()
    End Sub

    ''' <summary>
    ''' Tests write access by creating a folder, copying the user manual into it and deleting both.
    ''' Nothing is caught, so a failure reaches btnInstall_Click's handlers as an exception. If
    ''' sFolder_Install does not exist, nothing is tested.
    ''' </summary>
    Private Sub CheckPrivileges()
        Dim sTmpFolder As String
        Dim sTmpFile As String

        If My.Computer.FileSystem.DirectoryExists(sFolder_Install) Then
            ' The probe folder sits inside sFolder_Install and is deleted with all its contents at
            ' the end.
            sTmpFolder = sFolder_Install & "\" & AIRPORT & "_Install_Test"

            My.Computer.FileSystem.CreateDirectory(sTmpFolder)
            ' The source path is relative, so it is resolved against the process's current
            ' directory, and True overwrites any existing "test" file.
            My.Computer.FileSystem.CopyFile(ADDON_NAME & " User Manual.pdf", sTmpFolder & "\test", True)

            For Each sTmpFile In My.Computer.FileSystem.GetFiles(sTmpFolder, FileIO.SearchOption.SearchTopLevelOnly, "*.*")
                My.Computer.FileSystem.DeleteFile(sTmpFile)
            Next

            My.Computer.FileSystem.DeleteDirectory(sTmpFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
    End Sub

    ''' <summary>
    ''' Returns False if the user declines any of up to three prompts: duplicate AI sets, the main
    ''' summary, or skipping the backup. It also resets pbMax to PB_COUNT_BASE on every call.
    ''' </summary>
    Private Function ConfirmInstall() As Boolean
        Dim bAddOn_Certain As Boolean
        Dim sMsg As String
        Dim sMsgAddOns As String

        pbMax = PB_COUNT_BASE
        sMsgAddOns = ""

        bAddOn_Certain = False

        ' AI_DUP holds pipe-separated name prefixes. For example, with "Alpha|Beta" and boxes 1
        ' ("Alpha A") and 3 ("Alpha B") both checked and enabled, the count for "Alpha" is 2 and
        ' the user is asked whether to continue.
        If Not AI_DUP = "" Then
            Dim sAI_DUP_Array = Split(AI_DUP, "|")
            Dim sAI_DUP_s As String
            Dim iCount As Integer

            For Each sAI_DUP_s In sAI_DUP_Array
                iCount = 0

                If chkCustomAI_1.Text.StartsWith(sAI_DUP_s, StringComparison.OrdinalIgnoreCase) And chkCustomAI_1.Checked And chkCustomAI_1.Enabled Then
                    iCount = iCount + 1
                End If

                If chkCustomAI_2.Text.StartsWith(sAI_DUP_s, StringComparison.OrdinalIgnoreCase) And chkCustomAI_2.Checked And chkCustomAI_2.Enabled Then
                    iCount = iCount + 1
                End If

                If chkCustomAI_3.Text.StartsWith(sAI_DUP_s, StringComparison.OrdinalIgnoreCase) And chkCustomAI_3.Checked And chkCustomAI_3.Enabled Then
                    iCount = iCount + 1
                End If

                If chkCustomAI_4.Text.StartsWith(sAI_DUP_s, StringComparison.OrdinalIgnoreCase) And chkCustomAI_4.Checked And chkCustomAI_4.Enabled Then
                    iCount = iCount + 1
                End If

                If chkCustomAI_5.Text.StartsWith(sAI_DUP_s, StringComparison.OrdinalIgnoreCase) And chkCustomAI_5.Checked And chkCustomAI_5.Enabled Then
                    iCount = iCount + 1
                End If

                If chkCustomAI_6.Text.StartsWith(sAI_DUP_s, StringComparison.OrdinalIgnoreCase) And chkCustomAI_6.Checked And chkCustomAI_6.Enabled Then
                    iCount = iCount + 1
                End If

                If iCount > 1 Then
                    If MsgBox("You have selected two or more sets of AI that essentially duplicate each other (variations of """ & sAI_DUP_s & """).  Some AI aircraft may not park where expected. Continue with install?", MsgBoxStyle.YesNo) = vbNo Then Return False
                End If
            Next
        End If

        sMsg = "Please confirm that " & AIRPORT & " "

        ' A new install names the version, simulator and folder, while an update names only the
        ' folder.
        If rbNew.Checked Then
            sMsg &= "(" & VERSION & ") for " & sVer_Name & " is to be installed in folder """ & tbPath_Install.Text & """"
        Else
            sMsg &= "in folder """ & tbPath_Install.Text & """ is:" & vbCrLf & "  - to be updated"
        End If

        sMsgAddOns = ""
        ' Multiple mode lists each checked add-on on its own line and then adds the method phrase.
        ' Single mode uses the text of the first selected radio button in this fixed order, and
        ' rbPNW counts only when sVer is not VER_FS9.
        If rbCompatibility_Multiple.Checked Then
            If chkUT.Checked Then sMsgAddOns &= "     - " & chkUT.Text & vbCrLf
            If chkVanPlus.Checked Then sMsgAddOns &= "     - " & chkVanPlus.Text & vbCrLf
            If chkVicPlus.Checked Then sMsgAddOns &= "     - " & chkVicPlus.Text & vbCrLf
            If chkBCRoads.Checked Then sMsgAddOns &= "     - " & chkBCRoads.Text & vbCrLf
            If chkEVI.Checked Then sMsgAddOns &= "     - " & chkEVI.Text & vbCrLf
            If chkPNW.Checked Then sMsgAddOns &= "     - " & chkPNW.Text & vbCrLf
            If Not sMsgAddOns = "" Then sMsgAddOns = ":" & vbCrLf & sMsgAddOns & vbCrLf & "using the Scenery Library method"
        Else
            If rbUT.Checked Then
                sMsgAddOns = rbUT.Text
            Else
                If rbVanPlus.Checked Then
                    sMsgAddOns = rbVanPlus.Text
                Else
                    If rbVicPlus.Checked Then
                        sMsgAddOns = rbVicPlus.Text
                    Else
                        If rbBCRoads.Checked Then
                            sMsgAddOns = rbBCRoads.Text
                        Else
                            If rbEVI.Checked Then
                                sMsgAddOns = rbEVI.Text
                            Else
                                If rbBCRoads_and_EVI.Checked Then
                                    sMsgAddOns = rbBCRoads_and_EVI.Text
                                Else
                                    If Not sVer = VER_FS9 And rbPNW.Checked Then
                                        sMsgAddOns = rbPNW.Text
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            If Not sMsgAddOns = "" Then sMsgAddOns = " " & sMsgAddOns
        End If

        ' bAddOn_Certain is set only here, together with a non-empty sMsgAddOns, so the note test
        ' below reduces to "add-ons listed or HTAI_CESSNAS non-empty".
        If Not sMsgAddOns = "" Then
            sMsg &= " compatible with" & sMsgAddOns
            bAddOn_Certain = True
        End If

        sMsg &= "."

        ' Static aircraft boxes also trigger this note even when no AI box is checked.
        If chkCustomAI_1.Checked Or chkCustomAI_2.Checked Or chkCustomAI_3.Checked Or chkStaticAC_1.Checked _
                     Or chkStaticAC_2.Checked Or chkStaticAC_3.Checked Or chkStaticAC_4.Checked Or chkStaticAC_5.Checked _
                     Or chkStaticAC_6.Checked Or chkCustomAI_4.Checked Or chkCustomAI_5.Checked Or chkCustomAI_6.Checked Then
            sMsg &= vbCrLf & vbCrLf & "As well, one or more categories of static aircraft, AI aircraft and/or AI traffic files are to be installed."
        End If

        ' With both parts present the sentence reads "...you must install any other add-ons ...
        ' and the ... package separately"; with one part only, the joining "and" is left out.
        If (bAddOn_Certain And Not sMsgAddOns = "") Or Not HTAI_CESSNAS = "" Then
            sMsg &= vbCrLf & vbCrLf & "Please note, you must install "
            If Not sMsgAddOns = "" Then sMsg &= "any other add-ons with which you have specified compatibility"

            If Not HTAI_CESSNAS = "" Then
                If Not sMsgAddOns = "" Then sMsg &= " and "
                sMsg &= "the HTAI Single-Prop Cessna package"
            End If

            sMsg &= " separately."
        End If

        ' Assigning to the function name sets the return value, which the backup prompt below may
        ' overwrite.
        ConfirmInstall = (MsgBox(sMsg, vbYesNo) = vbYes)

        If ConfirmInstall Then
            ' The extra prompt appears only when the Scenery Library update is on and backup is
            ' off, and answering Yes keeps the result True.
            If chkSL_Update.Checked Then
                If Not chkSL_Backup.Checked Then
                    ConfirmInstall = (MsgBox("Are you sure you don't want to back up your Scenery Library?", vbYesNo) = vbYes)
                End If
            End If
        End If
    End Function
End Class
