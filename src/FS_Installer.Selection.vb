' Drives the installer form's selection stage: choosing a simulator, its root folder, new-install
' versus update mode and the target folder, then enabling the option controls that fit. A
' simulator click or root-folder change leads through SetVer to CheckCurrentStatus, which calls
' FindInstalled with the install path remembered for that simulator, then FindAddons and
' EnableControls. Per-simulator fields for the root path, install path and new/update flags are
' swapped into the shared text boxes and radio buttons on each switch. sVer is cleared whenever no
' install folder results, which turns off the version-dependent controls. CheckInstallFolder
' separately screens the folder in tbPath_Install and asks about each copy it finds there.
Partial Public Class FS_Installer
   Inherits System.Windows.Forms.Form

#Region "Private Functions"

   ''' <summary>
   ''' Returns the install folder for the current simulator and echoes it into tbPath_Install. A
   ''' non-empty sPath_Install is shown and returned untouched. Only an empty one triggers work: a
   ''' search under tbPath_FS\Addon Scenery in update mode, or a proposal of Addon
   ''' Scenery\ADDON_NAME in new mode. With neither mode checked the box stays empty. The caller
   ''' stores the returned text back into the per-simulator field, so an empty result forces a new
   ''' search next time.
   ''' </summary>
   Private Function FindInstalled(sPath_Install As String, sTopFolder As String, sKeyFile As String) As String

      Dim iInstances, iResponse As Integer
      Dim sAns, sPrevFolder, sFile, sPath_Search, sVersion As String

      sVersion = ""
      sPrevFolder = ""
      tbPath_Install.Text = sPath_Install
      If sPath_Install = "" Then
         ' sVersion is used only in the prompts below.
         sVersion = AIRPORT & " for " & sVer_Name
         sPath_Search = tbPath_FS.Text & "\Addon Scenery"

         Try
            If rbUpdate.Checked Then

               Cursor = Cursors.WaitCursor

               '>>> Search subfolders of the "Addon Scenery" folder for an existing version of AIRPORT

               iInstances = 0
               iResponse = MsgBoxResult.Cancel
               If My.Computer.FileSystem.DirectoryExists(sPath_Search) Then
                  ' The pattern matches any .bgl whose name starts with sKeyFile, at any depth, so
                  ' one copy can yield several hits, and the order GetFiles returns decides which
                  ' hits arrive together.
                  For Each sFile In My.Computer.FileSystem.GetFiles(sPath_Search, FileIO.SearchOption.SearchAllSubDirectories, sKeyFile & "*.bgl")

                     ' If PathToKeyFileFolder yields C:\Sim\Addon Scenery\Abc\scenery with
                     ' sTopFolder "scenery", the next two trims drop 8 characters and then the
                     ' 20-character search prefix, leaving \Abc. An empty result skips the file.
                     sFile = PathToKeyFileFolder(sFile, sKeyFile, sTopFolder)
                     If Not sFile = "" Then
                        sFile = sFile.Substring(0, sFile.Length - sTopFolder.Length - 1) 'trim "scenery" or "..\scenery"
                        sFile = sFile.Substring(sPath_Search.Length) 'trim outer folder path  (so sFile now begins with the first variable part of the subfolder path)
                        ' The new folder is compared only with the previous distinct folder, so
                        ' repeated hits in one folder count once as long as they arrive
                        ' consecutively.
                        If Not sFile.Equals(sPrevFolder) Then
                           iInstances = iInstances + 1
                           ' From the second distinct folder on, each prompt offers the folder
                           ' found before it: Yes adopts it, No moves on and Cancel aborts. For
                           ' folders \A, \B and \C answered No, No, the loop ends with iInstances
                           ' 3 and sPrevFolder \C, which the check after the loop offers last.
                           If iInstances > 1 Then
                              If iInstances = 2 Then
                                 sAns = "More than one instance of " & sVersion & " found in """ & sPath_Search & """.  Do you wish to overwrite """
                              Else
                                 sAns = "How about """
                              End If
                              ' Substring(1) drops the leading backslash that the trims leave in
                              ' place.
                              iResponse = MsgBox(sAns & sPrevFolder.Substring(1) & """?", MsgBoxStyle.YesNoCancel)
                              If iResponse = MsgBoxResult.Cancel Then
                                 iInstances = -1
                                 Exit For
                              ElseIf iResponse = MsgBoxResult.Yes Then
                                 ' Resetting the count to 1 leaves sPrevFolder on the accepted
                                 ' folder and routes to the success branch below.
                                 iInstances = 1
                                 Exit For
                              End If
                           End If
                           sPrevFolder = sFile
                        End If
                     End If
                  Next
               End If

               ' The count is above one here only when every earlier offer was declined. The last
               ' folder gets a YesNo prompt, and a No counts as a cancel.
               If iInstances > 1 Then
                  If MsgBox("How about """ & sPrevFolder.Substring(1) & """?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then iInstances = -1
               End If
               If iInstances < 0 Then
                  tbPath_Install.Text = ""
                  rbUpdate.Checked = False 'otherwise, deselecting the current button has no effect
               ElseIf iInstances = 0 Then
                  MsgBox(sVersion & " not found in """ & sPath_Search & """.")
                  tbPath_Install.Text = ""
               Else
                  ' sPrevFolder still begins with a backslash, so plain concatenation rebuilds the
                  ' full path.
                  tbPath_Install.Text = sPath_Search & sPrevFolder
               End If

               Cursor = Cursors.Arrow

            ElseIf rbNew.Checked Then
               ' Because of OrElse, the prompt appears only when the folder already exists. A
               ' missing folder is taken without asking.
               If Not My.Computer.FileSystem.DirectoryExists(sPath_Search & "\" & ADDON_NAME) OrElse
                      MsgBox("Folder ""Addon Scenery\" & ADDON_NAME & """ already in use. Use it anyway?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                  sPath_Search = sPath_Search & "\" & ADDON_NAME
               Else
                  MsgBox("Please designate another installation folder. (If it doesn't exist, it will be created.)")
                  sPath_Search = ""
               End If
               tbPath_Install.Text = sPath_Search
            End If
         Catch ex As UnauthorizedAccessException
            ' tbPath_Install keeps whatever it held when the exception was thrown, and that text
            ' is returned.
            MsgBox("You are not authorized to access this folder")
         End Try

      End If

      Return tbPath_Install.Text

   End Function

   ''' <summary>
   ''' Screens the folder already in tbPath_Install and returns the text left there, which is empty
   ''' when the folder is rejected or declined. It refuses drive roots and the bare Addon Scenery
   ''' folder of a simulator. It then searches below the folder for key files, offering each
   ''' distinct copy in turn when more than one exists, and finally reconciles the finds with the
   ''' new/update mode.
   ''' </summary>
   Private Function CheckInstallFolder(sTopFolder As String, sKeyFile As String) As String

      Dim iInstances As Integer = 0
      Dim sAns, sPrevFolder, sFile, sPath_Update As String
      Dim bUpdate As Boolean = Not rbNew.Checked 'if this is true, we're trying to update

      sPrevFolder = ""
      If tbPath_Install.Text = "" Then Return tbPath_Install.Text

      '>>> Check for unacceptable & inappropriate installation folder choices

      If tbPath_Install.Text.Length <= 3 Then
         ' A length of three or less, such as C:\, is taken as a drive root.
         MsgBox("Please select a folder, not a drive")
         tbPath_Install.Text = ""
         Return tbPath_Install.Text
      End If

      '>>> Designate the installation folder to check and update

      sPath_Update = tbPath_Install.Text
      ' A trailing \scenery (8 characters with the backslash) is cut so the next test sees the
      ' folder above it. The shortened value is used only for that test.
      If sPath_Update.EndsWith("\scenery", StringComparison.OrdinalIgnoreCase) Then
         sPath_Update = sPath_Update.Substring(0, sPath_Update.Length - 8)
      End If

      ' The folder is rejected only when the path ends with Addon Scenery and the folder
      ' GetFileFolder returns for it holds one of the three simulator executables, meaning the
      ' shared add-on root itself rather than a subfolder of it.
      If sPath_Update.EndsWith("Addon Scenery", StringComparison.OrdinalIgnoreCase) AndAlso
            (FileExists(GetFileFolder(sPath_Update) & "\fs9.exe", False) Or
             FileExists(GetFileFolder(sPath_Update) & "\fsx.exe", False) Or
             FileExists(GetFileFolder(sPath_Update) & "\Prepar3D.exe", False)) Then
         MsgBox(AIRPORT & " must be installed in a separate folder in Addon Scenery.")
         tbPath_Install.Text = ""
         Return tbPath_Install.Text
      End If

      '>>> Search subfolders of the "installed" folder for an existing version of AIRPORT

      Try
         Cursor = Cursors.WaitCursor
         If My.Computer.FileSystem.DirectoryExists(tbPath_Install.Text) Then
            ' Unlike in FindInstalled, hits here keep the top folder on their end, and sTopFolder
            ' plus its separator is stripped only when the chosen path is built.
            For Each sFile In My.Computer.FileSystem.GetFiles(tbPath_Install.Text, FileIO.SearchOption.SearchAllSubDirectories, sKeyFile & "*.bgl")

               sFile = PathToKeyFileFolder(sFile, sKeyFile, sTopFolder)
               If Not sFile = "" Then
                  ' The hit is made relative to the selected folder when it is long enough. A
                  ' shorter result is kept whole.
                  If sFile.Length >= tbPath_Install.Text.Length Then sFile = sFile.Substring(tbPath_Install.Text.Length)

                  If Not sFile.Equals(sPrevFolder) Then
                     iInstances = iInstances + 1
                     If iInstances > 1 Then
                        If iInstances = 2 Then
                           sAns = "The selected folder appears to contain more than one copy of " & AIRPORT & ".  Do you wish to overwrite """
                        Else
                           sAns = "How about """
                        End If
                        ' The prompt is YesNo only, with no cancel, so declining every offer falls
                        ' through to the prompt after the loop.
                        If MsgBox(sAns & sPrevFolder & """?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                           ' Example: with C:\X selected and a hit of \Abc\scenery with sTopFolder
                           ' "scenery", 12 - 7 - 1 leaves \Abc, giving C:\X\Abc.
                           tbPath_Install.Text = tbPath_Install.Text & sPrevFolder.Substring(0, sPrevFolder.Length - sTopFolder.Length - 1)
                           iInstances = 1
                           Exit For
                        End If
                     End If
                     sPrevFolder = sFile
                  End If
               End If
            Next
         End If

         ' bUpdate is False only for a new install, so this branch offers to switch to updating
         ' when a copy is already present.
         If Not bUpdate And iInstances > 0 Then
            ' When rbUpdate changes to checked, rbMode_CheckedChanged handles its CheckedChanged
            ' event, clears the stored install path and reruns CheckCurrentStatus before this
            ' method returns.
            If MsgBox(AIRPORT & " already installed in this folder.  Update it?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
               rbUpdate.Checked = True
            Else
               tbPath_Install.Text = ""
            End If
         ElseIf iInstances > 1 Then
            ' This is update mode with every offer declined. The last distinct copy is offered and
            ' trimmed the same way as above.
            If MsgBox("How about """ & sPrevFolder & """?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
               tbPath_Install.Text = tbPath_Install.Text & sPrevFolder.Substring(0, sPrevFolder.Length - sTopFolder.Length - 1)
            Else
               tbPath_Install.Text = ""
            End If
         ElseIf iInstances = 0 AndAlso My.Computer.FileSystem.DirectoryExists(tbPath_Install.Text) AndAlso
                  (((My.Computer.FileSystem.GetFiles(tbPath_Install.Text, FileIO.SearchOption.SearchTopLevelOnly).Count > 0) Or
                    (My.Computer.FileSystem.GetDirectories(tbPath_Install.Text, FileIO.SearchOption.SearchTopLevelOnly).Count > 0)) AndAlso
                    MsgBox("The selected folder is not empty and does not appear to contain " & AIRPORT & ". Use it anyway", MsgBoxStyle.YesNo) = MsgBoxResult.No) Then
            ' The folder is cleared only when no copy was found, the folder exists, it holds any
            ' file or subfolder, and the user answers No. An empty or missing folder is accepted
            ' silently.
            tbPath_Install.Text = ""
         End If

         Cursor = Cursors.Arrow

         ' This is the normal exit. The Return after End Try is reached only after an access error
         ' and returns whatever tbPath_Install holds at that point.
         Return tbPath_Install.Text


      Catch ex As UnauthorizedAccessException
         MsgBox("You are not authorized to access this folder")
      End Try

      Return tbPath_Install.Text

   End Function

   ''' <summary>
   ''' Refreshes the install path for the checked simulator, then the add-ons and the control
   ''' states. FS9 and Pv2 are searched whatever the mode. FSX and Pv1 are searched only when
   ''' rbUpdate or rbNew is checked, and the new-mode Else arm takes Pv1 whenever rbFSX is
   ''' unchecked.
   ''' </summary>
   Private Sub CheckCurrentStatus()

      ' SetVer runs first because the branch below is skipped when sVer is empty.
      SetVer()

      If sVer <> "" Then
         If rbFS9.Checked Then
            sPath_Install_FS9 = FindInstalled(sPath_Install_FS9, TOPFOLDER, KEYFILE)
         ElseIf rbPv2.Checked Then
            sPath_Install_Pv2 = FindInstalled(sPath_Install_Pv2, TOPFOLDER, KEYFILE)
         ElseIf rbUpdate.Checked Then
            If rbFSX.Checked Then
               sPath_Install_FSX = FindInstalled(sPath_Install_FSX, TOPFOLDER, KEYFILE)
            ElseIf rbPv1.Checked Then
               sPath_Install_Pv1 = FindInstalled(sPath_Install_Pv1, TOPFOLDER, KEYFILE)
            End If
         ElseIf rbNew.Checked Then
            If rbFSX.Checked Then
               sPath_Install_FSX = FindInstalled(sPath_Install_FSX, TOPFOLDER, KEYFILE)
            Else
               sPath_Install_Pv1 = FindInstalled(sPath_Install_Pv1, TOPFOLDER, KEYFILE)
            End If
         End If

         ' An empty install folder clears sVer, so EnableControls treats no version as recognised
         ' and disables the install button.
         If tbPath_Install.Text = "" Then sVer = ""

      End If

      FindAddons()

      EnableControls()

   End Sub

   ''' <summary>
   ''' Sets Enabled on the form's controls in three tiers held in bOK: a simulator is checked; a
   ''' root path and a mode are also set; and sVer equals one of the four version constants. The
   ''' version flags then narrow individual controls. No selection changes here except the lights
   ''' case below.
   ''' </summary>
   Private Sub EnableControls()

      Dim bFS9, bFSX, bPv1, bPv2, bOK As Boolean

      bFS9 = sVer = VER_FS9
      bFSX = sVer = VER_FSX
      bPv1 = sVer = VER_PV1
      bPv2 = sVer = VER_PV2

      bOK = rbFS9.Checked Or rbFSX.Checked Or rbPv1.Checked Or rbPv2.Checked

      lblAirport.Enabled = bOK
      rbNew.Enabled = bOK
      rbUpdate.Enabled = bOK

      lblPath_FS.Enabled = bOK
      btnPath_FS.Enabled = bOK
      tbPath_FS.Enabled = bOK

      ' The second tier needs a simulator, a non-empty root path and either mode. It gates the
      ' install-path and compatibility controls.
      bOK = bOK And Not tbPath_FS.Text = "" And (rbNew.Checked Or rbUpdate.Checked)

      lblPath_Install.Enabled = bOK
      btnPath_Install.Enabled = bOK
      tbPath_Install.Enabled = bOK

      lblCompatibility.Enabled = bOK
      gbCompatibility.Enabled = bOK
      gbCompatibility_Addons.Enabled = bOK

      chkUT.Enabled = bOK

      chkPNW.Enabled = bOK And Not bFS9
      chkVanPlus.Enabled = bOK And Not bPv2
      chkVicPlus.Enabled = bOK And Not bPv2
      ' These two boxes follow the FS9 version flag alone, independent of the tiers.
      chkBCRoads.Enabled = bFS9
      chkEVI.Enabled = bFS9

      ' The third tier holds only when sVer matches a known version, which CheckCurrentStatus
      ' prevents when no install folder was found.
      bOK = bFS9 Or bFSX Or bPv1 Or bPv2

      lblOptionalScenery.Enabled = bOK
      chkSaveAll.Enabled = bOK

      lblLights.Enabled = bOK
      gbLights.Enabled = bOK
      rbLights_Custom.Enabled = bOK And Not bPv2
      ' rbLights_Custom was just disabled whenever bPv2 is true, so this test reduces to bOK And
      ' bPv2 and moves that version onto stock lights.
      If bOK And bPv2 And Not rbLights_Custom.Enabled Then rbLights_Stock.Checked = True

      ' Each optional scenery box is gated by its tag through IfForThisVersion.
      chkOptionalScenery_1.Enabled = bOK And IfForThisVersion(SCENERY_1)
      chkOptionalScenery_2.Enabled = bOK And IfForThisVersion(SCENERY_2)
      chkOptionalScenery_3.Enabled = bOK And IfForThisVersion(SCENERY_3)
      chkOptionalScenery_4.Enabled = bOK And IfForThisVersion(SCENERY_4)
      chkOptionalScenery_5.Enabled = bOK And IfForThisVersion(SCENERY_5)
      chkOptionalScenery_6.Enabled = bOK And IfForThisVersion(SCENERY_6)
      chkOptionalScenery_7.Enabled = bOK And IfForThisVersion(SCENERY_7)
      chkOptionalScenery_8.Enabled = bOK And IfForThisVersion(SCENERY_8)

      lblStaticAC.Enabled = bOK
      ' A static aircraft box is also disabled while a checked custom AI entry names the same
      ' aircraft by prefix, as SameAIChecked reports.
      chkStaticAC_1.Enabled = bOK And IfForThisVersion(STATIC_AC_1) And Not SameAIChecked(STATIC_AC_1)
      chkStaticAC_2.Enabled = bOK And IfForThisVersion(STATIC_AC_2) And Not SameAIChecked(STATIC_AC_2)
      chkStaticAC_3.Enabled = bOK And IfForThisVersion(STATIC_AC_3) And Not SameAIChecked(STATIC_AC_3)
      chkStaticAC_4.Enabled = bOK And IfForThisVersion(STATIC_AC_4) And Not SameAIChecked(STATIC_AC_4)
      chkStaticAC_5.Enabled = bOK And IfForThisVersion(STATIC_AC_5) And Not SameAIChecked(STATIC_AC_5)
      chkStaticAC_6.Enabled = bOK And IfForThisVersion(STATIC_AC_6) And Not SameAIChecked(STATIC_AC_6)

      lblAI.Enabled = bOK
      chkCustomAI_1.Enabled = bOK
      chkCustomAI_2.Enabled = bOK
      chkCustomAI_3.Enabled = bOK
      chkCustomAI_4.Enabled = bOK
      chkCustomAI_5.Enabled = bOK
      chkCustomAI_6.Enabled = bOK

      chkInstallACs.Enabled = bOK
      tbPath_AC.Enabled = bOK
      btnPath_AC.Enabled = bOK

      lblVIVA.Enabled = bOK And Not bPv2
      chkVIVA.Enabled = bOK And Not bPv2
      tbPath_VIVA.Enabled = bOK And Not bPv2
      btnPath_VIVA.Enabled = bOK And Not bPv2
      lblVIVA_Version.Enabled = bOK And Not bPv2
      gbVIVA_Version.Enabled = bOK And Not bPv2

      ' In VB, And binds tighter than Or, so each Visible And Checked pair forms one term.
      ' Installing needs a known version, an existing folder unless in new mode, and single
      ' compatibility, chkUT, or some visible and checked compatibility box.
      btnInstall.Enabled = (bFS9 Or bFSX Or bPv1 Or bPv2) And
                           (rbNew.Checked Or My.Computer.FileSystem.DirectoryExists(tbPath_Install.Text)) And
                           (rbCompatibility_Single.Checked Or chkUT.Checked Or
                            chkPNW.Visible And chkPNW.Checked Or
                            chkBCRoads.Visible And chkBCRoads.Checked Or
                            chkEVI.Visible And chkEVI.Checked Or
                            chkVanPlus.Visible And chkVanPlus.Checked Or
                            chkVicPlus.Visible And chkVicPlus.Checked)

      bOK = True
      ' chkSL_Update is enabled whenever lblSL_Name has text. chkSL_Backup is enabled only while
      ' chkSL_Update is checked.
      Dim bSL As Boolean = chkSL_Update.Checked
      chkSL_Update.Enabled = bOK And Not lblSL_Name.Text = ""
      lblSL_Name.Enabled = bOK
      tbSL_Name.Enabled = bOK
      chkSL_Backup.Enabled = bOK And bSL

   End Sub

#Region "Key Down Enter"

   ''' <summary>
   ''' Enter moves focus to btnInstall. Leaving tbPath_FS this way raises its Leave event, so
   ''' GetFSFolder validates the root path.
   ''' </summary>
   Private Sub KeyDown_Enter(sender As Object, e As KeyEventArgs) Handles tbPath_FS.KeyDown, tbPath_Install.KeyDown, tbPath_AC.KeyDown, tbSL_Name.KeyDown

      If e.KeyCode = Keys.Enter Then btnInstall.Focus()

   End Sub

#End Region

   ''' <summary>
   ''' Decides whether an option string applies to the current version. An empty sVer or option
   ''' gives False. An option without a leading &lt; after trimming applies to every version. A
   ''' tagged option applies when the text before the first &gt; contains the last character of
   ''' sVer. Example: option &lt;9X&gt;Name returns True when sVer ends in X and False when it ends
   ''' in 2.
   ''' </summary>
   Private Function IfForThisVersion(sOption As String) As Boolean

      If sVer = "" OrElse sOption = "" OrElse (sOption.Trim.StartsWith("<") AndAlso Not (sOption.IndexOf(">") > 0 And
                    sOption.Substring(0, sOption.IndexOf(">")).IndexOf(sVer.Substring(sVer.Length - 1)) >= 0)) Then
         Return False
      Else
         Return True
      End If

   End Function

   ''' <summary>
   ''' Returns True when the custom AI name, cut at its first ( and trimmed, has no case-insensitive
   ''' prefix relation with any STATIC_AC constant. Example: Abc (xyz) becomes Abc, which matches a
   ''' static entry Abc Static and so gives False. A name starting with ( trims to empty, and since
   ''' every string starts with an empty string, the result is then False.
   ''' </summary>
   Private Function NoStaticEquiv(sCustomAI As String) As Boolean

      ' Appending ( guarantees that IndexOf finds one, so a name without parentheses is kept
      ' whole.
      sCustomAI = sCustomAI.Substring(0, (sCustomAI & "(").IndexOf("(")).Trim
      Return Not (STATIC_AC_1.StartsWith(sCustomAI, StringComparison.OrdinalIgnoreCase) OrElse sCustomAI.StartsWith(STATIC_AC_1, StringComparison.OrdinalIgnoreCase) OrElse
      STATIC_AC_2.StartsWith(sCustomAI, StringComparison.OrdinalIgnoreCase) OrElse sCustomAI.StartsWith(STATIC_AC_2, StringComparison.OrdinalIgnoreCase) OrElse
      STATIC_AC_3.StartsWith(sCustomAI, StringComparison.OrdinalIgnoreCase) OrElse sCustomAI.StartsWith(STATIC_AC_3, StringComparison.OrdinalIgnoreCase) OrElse
      STATIC_AC_4.StartsWith(sCustomAI, StringComparison.OrdinalIgnoreCase) OrElse sCustomAI.StartsWith(STATIC_AC_4, StringComparison.OrdinalIgnoreCase) OrElse
      STATIC_AC_5.StartsWith(sCustomAI, StringComparison.OrdinalIgnoreCase) OrElse sCustomAI.StartsWith(STATIC_AC_5, StringComparison.OrdinalIgnoreCase) OrElse
      STATIC_AC_6.StartsWith(sCustomAI, StringComparison.OrdinalIgnoreCase) OrElse sCustomAI.StartsWith(STATIC_AC_6, StringComparison.OrdinalIgnoreCase))

   End Function

   ''' <summary>
   ''' Returns True when any checked custom AI box's constant and sStaticAC are prefixes of one
   ''' another, ignoring case. Unlike NoStaticEquiv, no parenthesised suffix is removed, and an
   ''' empty string on either side counts as a match.
   ''' </summary>
   Private Function SameAIChecked(sStaticAC As String) As Boolean

      Return (chkCustomAI_1.Checked AndAlso (CUSTOM_AI_1.StartsWith(sStaticAC, StringComparison.OrdinalIgnoreCase) OrElse sStaticAC.StartsWith(CUSTOM_AI_1, StringComparison.OrdinalIgnoreCase))) OrElse
              (chkCustomAI_2.Checked AndAlso (CUSTOM_AI_2.StartsWith(sStaticAC, StringComparison.OrdinalIgnoreCase) OrElse sStaticAC.StartsWith(CUSTOM_AI_2, StringComparison.OrdinalIgnoreCase))) OrElse
              (chkCustomAI_3.Checked AndAlso (CUSTOM_AI_3.StartsWith(sStaticAC, StringComparison.OrdinalIgnoreCase) OrElse sStaticAC.StartsWith(CUSTOM_AI_3, StringComparison.OrdinalIgnoreCase))) OrElse
              (chkCustomAI_4.Checked AndAlso (CUSTOM_AI_4.StartsWith(sStaticAC, StringComparison.OrdinalIgnoreCase) OrElse sStaticAC.StartsWith(CUSTOM_AI_4, StringComparison.OrdinalIgnoreCase))) OrElse
              (chkCustomAI_5.Checked AndAlso (CUSTOM_AI_5.StartsWith(sStaticAC, StringComparison.OrdinalIgnoreCase) OrElse sStaticAC.StartsWith(CUSTOM_AI_5, StringComparison.OrdinalIgnoreCase))) OrElse
              (chkCustomAI_6.Checked AndAlso (CUSTOM_AI_6.StartsWith(sStaticAC, StringComparison.OrdinalIgnoreCase) OrElse sStaticAC.StartsWith(CUSTOM_AI_6, StringComparison.OrdinalIgnoreCase)))

   End Function

   ''' <summary>
   ''' Switches the form to the clicked simulator. It fills tbPath_FS from the remembered path or,
   ''' when there is none, from a registry lookup. It then restores that simulator's mode and
   ''' install path and rechecks the status. While bStartup is set the switching is skipped and only
   ''' the trailing resets run, after which bStartup is cleared.
   ''' </summary>
   Private Sub rbFS_Click(sender As Object, e As EventArgs) Handles rbFS9.Click, rbFSX.Click, rbPv1.Click, rbPv2.Click

      If Not bStartup Then
         Close_KillMipmaps()

         If sender Is rbFS9 Then
            If sPath_FS9 = "" Then 'attempt to get FS path from registry
               tbPath_FS.Text = GetRegItem("Flight Simulator\9.0", "EXE Path", True, "FS9.exe", False)
               If Not tbPath_FS.Text = "" Then
                  sPath_FS9 = tbPath_FS.Text
                  ' A registry hit also seeds the aircraft folder under the root unless one is
                  ' already stored.
                  If sPath_AC_FS9 = "" Then sPath_AC_FS9 = sPath_FS9 & "\Aircraft"
               End If
            Else
               tbPath_FS.Text = sPath_FS9
            End If
            ' All four buttons are set explicitly so exactly one of them is checked afterwards.
            rbFS9.Checked = True
            rbFSX.Checked = False
            rbPv1.Checked = False
            rbPv2.Checked = False
            ' Restoring the mode can raise CheckedChanged. If it does, rbMode_CheckedChanged runs
            ' with this simulator already checked and clears its stored install path before the
            ' line that copies it into tbPath_Install.
            rbNew.Checked = bNew_FS9
            rbUpdate.Checked = bUpdate_FS9
            sPath_FS = sPath_FS9
            tbPath_Install.Text = sPath_Install_FS9
         ElseIf sender Is rbFSX Then
            If sPath_FSX = "" Then 'attempt to get FSX path from registry
               tbPath_FS.Text = GetRegItem("Flight Simulator\10.0", "SetupPath", True, "FSX.exe", False)
               If Not tbPath_FS.Text = "" Then
                  sPath_FSX = tbPath_FS.Text
                  If sPath_AC_FSX = "" Then sPath_AC_FSX = sPath_FSX & "\SimObjects\Airplanes"
               End If
            Else
               tbPath_FS.Text = sPath_FSX
            End If
            rbFS9.Checked = False
            rbFSX.Checked = True
            rbPv1.Checked = False
            rbPv2.Checked = False
            rbNew.Checked = bNew_FSX
            sPath_FS = sPath_FSX
            rbUpdate.Checked = bUpdate_FSX
            tbPath_Install.Text = sPath_Install_FSX
         ElseIf sender Is rbPv1 Then
            If sPath_Pv1 = "" Then 'attempt to get Pv1 path from registry
               tbPath_FS.Text = GetRegItem("Prepar3D", "SetupPath", True, "Prepar3D.exe", False)
               If Not tbPath_FS.Text = "" Then
                  sPath_Pv1 = tbPath_FS.Text
                  If sPath_AC_Pv1 = "" Then sPath_AC_Pv1 = sPath_Pv1 & "\SimObjects\Airplanes"
               End If
            Else
               tbPath_FS.Text = sPath_Pv1
            End If
            rbFS9.Checked = False
            rbFSX.Checked = False
            rbPv1.Checked = True
            rbPv2.Checked = False
            rbNew.Checked = bNew_Pv1
            sPath_FS = sPath_Pv1
            rbUpdate.Checked = bUpdate_Pv1
            tbPath_Install.Text = sPath_Install_Pv1
         ElseIf sender Is rbPv2 Then
            If sPath_Pv2 = "" Then 'attempt to get Pv2 path from registry
               tbPath_FS.Text = GetRegItem("Prepar3D v2", "SetupPath", True, "Prepar3D.exe", False)
               If Not tbPath_FS.Text = "" Then
                  sPath_Pv2 = tbPath_FS.Text
                  If sPath_AC_Pv2 = "" Then sPath_AC_Pv2 = sPath_Pv2 & "\SimObjects\Airplanes"
               End If
            Else
               tbPath_FS.Text = sPath_Pv2
            End If
            rbFS9.Checked = False
            rbFSX.Checked = False
            rbPv1.Checked = False
            rbPv2.Checked = True
            rbNew.Checked = bNew_Pv2
            rbUpdate.Checked = bUpdate_Pv2
            sPath_FS = sPath_Pv2
            tbPath_Install.Text = sPath_Install_Pv2
         End If

         SetVer()

         ' An empty root path skips the status check and reports the failure using the clicked
         ' button's caption.
         If Not tbPath_FS.Text = "" Then
            ' A newly selected simulator always starts from single compatibility.
            rbCompatibility_Single.Checked = True
            CheckCurrentStatus()
         Else
            MsgBox("The Installer was unable to find " & CType(sender, RadioButton).Text & ".")
         End If

         ConfigurePanel(True)
      End If

      ' These resets run on every click, including the startup call.
      chkSL_Backup.Checked = True
      bStartup = False
      bACInstalledMsgIssued = False
      EnableControls()

   End Sub

   ''' <summary>
   ''' Handles both the browse button and leaving the root-path box. The box's text is stored as
   ''' sPath_FS and as the checked simulator's path, then checked for that simulator's executable. A
   ''' missing executable only warns and refocuses the box, and CheckCurrentStatus runs in every
   ''' case.
   ''' </summary>
   Private Sub GetFSFolder(sender As Object, e As EventArgs) Handles btnPath_FS.Click, tbPath_FS.Leave

      Dim sAppVer, sEXEVer As String
      sAppVer = ""
      sEXEVer = ""

      If sender Is btnPath_FS Then ChooseFolder(tbPath_FS, tbPath_FS.Text, False)
      sPath_FS = tbPath_FS.Text

      If rbFS9.Checked Then
         sAppVer = VER_FS9
         sPath_FS9 = tbPath_FS.Text
         ' The FS9 and FSX version constants double as executable names, while both Pv variants
         ' test one fixed name.
         sEXEVer = VER_FS9
      ElseIf rbFSX.Checked Then
         sAppVer = VER_FSX
         sPath_FSX = tbPath_FS.Text
         sEXEVer = VER_FSX
      ElseIf rbPv1.Checked Then
         sAppVer = VER_PV1
         sPath_Pv1 = tbPath_FS.Text
         sEXEVer = "Prepar3D"
      ElseIf rbPv2.Checked Then
         sAppVer = VER_PV2
         sPath_Pv2 = tbPath_FS.Text
         sEXEVer = "Prepar3D"
      End If

      ' The check is skipped when no simulator is checked or the box is empty.
      If Not sAppVer = "" And Not tbPath_FS.Text = "" Then
         Try
            If Not My.Computer.FileSystem.FileExists(tbPath_FS.Text & "\" & sEXEVer & ".exe") Then
               MsgBox("The selected folder does not contain " & sAppVer & ".  Please select another folder")
               tbPath_FS.Focus()
            End If
         Catch ex As UnauthorizedAccessException
            MsgBox("You are not authorized to access this folder")
            ' Only the text box is cleared. The path fields assigned above keep the rejected text.
            tbPath_FS.Text = ""
         End Try
      End If

      CheckCurrentStatus()

   End Sub

   ''' <summary>
   ''' Both the button being cleared and the one being set raise CheckedChanged, and acting only for
   ''' the checked sender makes this run once per mode switch. It records the mode for the current
   ''' simulator so rbFS_Click can restore it. It also empties that simulator's stored install path,
   ''' which makes FindInstalled search or propose a folder afresh.
   ''' </summary>
   Private Sub rbMode_CheckedChanged(sender As Object, e As EventArgs) Handles rbNew.CheckedChanged, rbUpdate.CheckedChanged

      If CType(sender, RadioButton).Checked Then

         If rbFS9.Checked = True Then
            sPath_Install_FS9 = ""
            bNew_FS9 = rbNew.Checked
            bUpdate_FS9 = rbUpdate.Checked
         ElseIf rbFSX.Checked = True Then
            sPath_Install_FSX = ""
            bNew_FSX = rbNew.Checked
            bUpdate_FSX = rbUpdate.Checked
         ElseIf rbPv1.Checked = True Then
            sPath_Install_Pv1 = ""
            bNew_Pv1 = rbNew.Checked
            bUpdate_Pv1 = rbUpdate.Checked
         ElseIf rbPv2.Checked = True Then
            sPath_Install_Pv2 = ""
            bNew_Pv2 = rbNew.Checked
            bUpdate_Pv2 = rbUpdate.Checked
         End If

         SetVer()
         ' CheckCurrentStatus already ends with EnableControls, and the call after ConfigurePanel
         ' repeats it once the panel has been configured.
         CheckCurrentStatus()
         ConfigurePanel(True)
         EnableControls()
      End If

   End Sub

#End Region

End Class
