' Installs a scenery add-on for a flight simulator, driven by a config.dat file in the folder the
' installer runs from. Form_Load loads each recognised NAME=value line of config.dat into the
' private field of the same name through reflection, then labels the option boxes. A one-shot
' timer defers layout until the form is shown. The install helpers copy files from the archive
' folder into paths the form shares (sFolder_Main_Scenery, sFolder_Main_Texture, sFolder_Install),
' choosing them by the sVer_Install version string, and give disabled files an ".xxx" extension.
' SceneryLibrary edits the scenery.cfg that FindSceneryLibrary locates, while RestorePrevious and
' Form_Closing undo an install and clear temporary files.
Imports System.IO

Partial Public Class FS_Installer
    Inherits System.Windows.Forms.Form

#Region "Win Form Initialization"

    ''' <summary>
    ''' The settings config.dat may set, each under the field's own name.
    ''' </summary>
    Private Const CONFIG_SETTINGS As String = "AIRPORT VERSION RELEASE SERVER REPORT_TO ADDON_NAME KEYFILE TOPFOLDER " &
        "HTAI_CESSNAS AI_DUP AIRCRAFT CUSTOM_LIGHTS bVanPlus bVicPlus bBCRoads bEVI STATIC_AC_0 STATIC_AC_1 STATIC_AC_2 " &
        "STATIC_AC_3 STATIC_AC_4 STATIC_AC_5 STATIC_AC_6 SCENERY_1 SCENERY_2 SCENERY_3 SCENERY_4 SCENERY_5 SCENERY_6 " &
        "SCENERY_7 SCENERY_8 CUSTOM_AI_1 CUSTOM_AI_2 CUSTOM_AI_3 CUSTOM_AI_4 CUSTOM_AI_5 CUSTOM_AI_6"

    ''' <summary>
    ''' Reads the add-on's definition from config.dat in the archive folder the installer runs in,
    ''' one NAME=value line a setting, and names the option boxes after it. The layout waits for
    ''' tmrStartUp, since it must run while the form is shown.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim listConfig As New List(Of String)
        Dim sName As String
        Dim fiSetting As Reflection.FieldInfo

        ' The archive folder is the process's current directory, with a trailing backslash so that
        ' bare names such as "config.dat" and the Contents.txt entries can be appended directly.
        sFolder_Archive = CurDir() & "\"
        ' A missing config.dat adds nothing to the list, so every setting keeps its field's
        ' default value; ReadTextFile_List has already trimmed each line.
        ReadTextFile_List(sFolder_Archive & "config.dat", listConfig)
        For Each sLine As String In listConfig
            ' Appending "=" guarantees IndexOf finds one, so a line without "=" yields its whole
            ' text as the name; "VERSION = 1.2" yields "VERSION".
            sName = sLine.Substring(0, (sLine & "=").IndexOf("=")).Trim
            ' Padding both strings with spaces makes this a whole-word match, so a partial name
            ' such as "STATIC_AC" does not match "STATIC_AC_0".
            If (" " & CONFIG_SETTINGS & " ").Contains(" " & sName & " ") Then
                ' GetField matches the name exactly, case included, and only among private
                ' instance fields, so every name in CONFIG_SETTINGS must be declared that way on
                ' this class.
                fiSetting = GetType(FS_Installer).GetField(sName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                ' The text after the first "=" is converted to the field's own type, so
                ' "bVanPlus=True" stores Boolean True and "SCENERY_1=..." stores the raw option
                ' string.
                fiSetting.SetValue(Me, Convert.ChangeType(GetStringValue(sLine), fiSetting.FieldType))
            End If
        Next
        ' The comparison is exact and case-sensitive, so "cyyj" in config.dat leaves bCYYJ False.
        bCYYJ = AIRPORT.Equals("CYYJ")

        Text = ADDON_NAME & " " & VERSION
        tbSL_Name.Text = ADDON_NAME
        ' Each box shows only the display part of its option string; the full string stays in the
        ' field for the install steps.
        chkOptionalScenery_1.Text = OptionName(SCENERY_1)
        chkOptionalScenery_2.Text = OptionName(SCENERY_2)
        chkOptionalScenery_3.Text = OptionName(SCENERY_3)
        chkOptionalScenery_4.Text = OptionName(SCENERY_4)
        chkOptionalScenery_5.Text = OptionName(SCENERY_5)
        chkOptionalScenery_6.Text = OptionName(SCENERY_6)
        chkOptionalScenery_7.Text = OptionName(SCENERY_7)
        chkOptionalScenery_8.Text = OptionName(SCENERY_8)
        chkStaticAC_1.Text = OptionName(STATIC_AC_1)
        chkStaticAC_2.Text = OptionName(STATIC_AC_2)
        chkStaticAC_3.Text = OptionName(STATIC_AC_3)
        chkStaticAC_4.Text = OptionName(STATIC_AC_4)
        chkStaticAC_5.Text = OptionName(STATIC_AC_5)
        chkStaticAC_6.Text = OptionName(STATIC_AC_6)
        chkCustomAI_1.Text = OptionName(CUSTOM_AI_1)
        chkCustomAI_2.Text = OptionName(CUSTOM_AI_2)
        chkCustomAI_3.Text = OptionName(CUSTOM_AI_3)
        chkCustomAI_4.Text = OptionName(CUSTOM_AI_4)
        chkCustomAI_5.Text = OptionName(CUSTOM_AI_5)
        chkCustomAI_6.Text = OptionName(CUSTOM_AI_6)

        ' The handler is attached here rather than with Handles. The timer therefore fires only
        ' after Load has returned and the form can be shown.
        AddHandler tmrStartUp.Tick, AddressOf tmrStartUp_Tick
        tmrStartUp.Start()
    End Sub

    ''' <summary>
    ''' Lays out the shown form once, then passes through rbFS_Click while bStartup is still True, which
    ''' runs its resets and clears bStartup.
    ''' </summary>
    Private Sub tmrStartUp_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Stopping the timer first turns it into a one-time trigger, so the layout and resets
        ' never repeat.
        tmrStartUp.Stop()
        ConfigurePanel(True)
        rbFS_Click(sender, e)
    End Sub

    ''' <summary>
    ''' The name an option's box shows: its first "|" field, without a leading "&lt;...&gt;" version tag.
    ''' </summary>
    Private Function OptionName(ByVal sOption As String) As String
        ' "<V2> Extra Lights | KCYY, KCYB" becomes "<V2> Extra Lights" after the split, then
        ' "Extra Lights" once the tag is dropped. A string with no "|" is used whole.
        sOption = Split(sOption, "|")(0).Trim
        If sOption.StartsWith("<") Then sOption = sOption.Substring(sOption.IndexOf(">") + 1).Trim
        Return sOption
    End Function

    ''' <summary>
    ''' Does nothing unless bInstall is True. Scenery files go to sFolder_Main_Scenery and textures
    ''' to sFolder_Main_Texture. With bEnable False, each copied .bgl is renamed with an ".xxx"
    ''' extension.
    ''' </summary>
    Private Sub InstallFilesInFolder(sFolder As String, bInstall As Boolean, bEnable As Boolean, bSearchAllSubs As Boolean)

        Dim sFolder_temp As String
        Dim sPath As String
        Dim SearchSub As FileIO.SearchOption
        Dim sVer_File As String = ""
        Dim sName_File As String

        If (bSearchAllSubs) Then
            SearchSub = FileIO.SearchOption.SearchAllSubDirectories
        Else
            SearchSub = FileIO.SearchOption.SearchTopLevelOnly
        End If

        If (bInstall) Then
            ' The PV2 folder is a sibling of sFolder: "C:\Arc\Opt1" is replaced by "C:\Arc\PV2"
            ' when the Pv2 option is checked and that folder exists.
            sFolder_temp = Path.GetFullPath(Path.GetDirectoryName(sFolder) & "\PV2")
            If (rbPv2.Checked And FolderExists(sFolder_temp, False)) Then sFolder = sFolder_temp
            sFolder = Path.GetFullPath(sFolder)

            For Each sPath In My.Computer.FileSystem.GetFiles(sFolder, SearchSub, "*.bgl")
                ' A file's version comes from a tag in its path, which is matched
                ' case-sensitively. A later test overrides an earlier one, so "a_P_FSX.bgl" counts
                ' as VER_FSX.
                sVer_File = ""
                If (sPath.IndexOf("_PV2.") > 0 Or sPath.IndexOf("_P.") > 0) Then sVer_File = VER_PV2
                If (sPath.IndexOf("_FS9.") > 0 Or sPath.IndexOf("_9.") > 0) Then sVer_File = VER_FS9
                If (sPath.IndexOf("_FSX.") > 0 Or sPath.IndexOf("_X.") > 0) Then sVer_File = VER_FSX

                ' Untagged files always install. Tagged ones install only when they match
                ' sVer_Install, or when they are PV2-tagged and Pv2 is selected.
                If ((sVer_File = "" Or sVer_File.Equals(sVer_Install)) Or (sVer_File.Equals(VER_PV2) And rbPv2.Checked)) Then CopyFileToFolder(sPath, sFolder_Main_Scenery, False)

                sName_File = Path.GetFileName(sPath)
                ' The rename targets the name in the main scenery folder, giving it the ".xxx"
                ' form that DisableFile and ReEnableFile also work with in SaveAI.
                If (Not bEnable) Then RenameFile(sFolder_Main_Scenery & "\" & sName_File, sName_File & ".xxx")
            Next
            ' Textures are gathered from every subfolder regardless of bSearchAllSubs or version
            ' tag.
            For Each sPath In My.Computer.FileSystem.GetFiles(sFolder, FileIO.SearchOption.SearchAllSubDirectories, "*.bmp")
                CopyFileToFolder(sPath, sFolder_Main_Texture, False)
            Next
            For Each sPath In My.Computer.FileSystem.GetFiles(sFolder, FileIO.SearchOption.SearchAllSubDirectories, "*.dds")
                CopyFileToFolder(sPath, sFolder_Main_Texture, False)
            Next

            ' Recursive calls search only the top level, so each nested scenery or texture folder
            ' adds one level at a time.
            If (FolderExists(sFolder & "\scenery", False)) Then InstallFilesInFolder(sFolder & "\scenery", bInstall, bEnable, False)
            If (FolderExists(sFolder & "\texture", False)) Then InstallFilesInFolder(sFolder & "\texture", bInstall, bEnable, False)
            ' sVer_File holds the tag of the last .bgl visited, or "" if there was none, so the
            ' PV2 branch depends on that last file alone.
            If (FolderExists(sFolder & "\PV2", False) And sVer_File.Equals(VER_PV2)) Then
                InstallFilesInFolder(sFolder & "\PV2", bInstall, bEnable, False)
            Else
                If (FolderExists(sFolder & "\FS9", False) And sVer_Install.Equals(VER_FS9)) Then InstallFilesInFolder(sFolder & "\FS9", bInstall, bEnable, False)
                If (FolderExists(sFolder & "\FSX", False) And sVer_Install.Equals(VER_FSX)) Then InstallFilesInFolder(sFolder & "\FSX", bInstall, bEnable, False)
            End If

            For Each sPath In My.Computer.FileSystem.GetDirectories(sFolder, FileIO.SearchOption.SearchTopLevelOnly)
                ' The test runs on the whole upper-cased path. "...\Opt\texture.ai" is copied as a
                ' folder under its own name, while "...\Opt\texture" itself is left to the
                ' recursion above.
                If ((sPath.Replace("/", "\").ToUpper.IndexOf("\TEXTURE") > 0 And (Not sPath.EndsWith("texture", StringComparison.OrdinalIgnoreCase)))) Then
                    CopyFolder(sPath, sFolder_Main_Texture & "\" & Path.GetFileName(sPath), False)
                End If
            Next
        End If
    End Sub

    Private Sub InstallCompatibilityFiles()

        ProgressBar.UpdateProgressBar(-1, -1, "Installing compatibility files")

        'Compatibility files
        If (rbCompatibility_Single.Checked) Then
            ' Only the single-compatibility mode installs anything. The first option that is both
            ' checked and enabled wins, in the order UT, PNW, VanPlus, VicPlus.
            If (rbUT.Checked And rbUT.Enabled) Then
                InstallCompFiles("UT")
            Else

                If (rbPNW.Checked And rbPNW.Enabled) Then
                    InstallCompFiles("PNW")
                Else
                    If (rbVanPlus.Checked And rbVanPlus.Enabled) Then
                        InstallCompFiles("VanPlus")
                    Else
                        If (rbVicPlus.Checked And rbVicPlus.Enabled) Then
                            InstallCompFiles("VicPlus")
                        Else
                            ' When none of those applies, the Default set is installed and BCRoads
                            ' and EVI are added on top; the combined option installs both.
                            InstallCompFiles("Default")

                            If (rbBCRoads.Checked And rbBCRoads.Enabled) Or (rbBCRoads_and_EVI.Checked And rbBCRoads_and_EVI.Enabled) Then _
                                InstallCompFiles("BCRoads")

                            If (rbEVI.Checked And rbEVI.Enabled) Or (rbBCRoads_and_EVI.Checked And rbBCRoads_and_EVI.Enabled) Then _
                                InstallCompFiles("EVI")
                        End If
                    End If
                End If
            End If
        End If

        ' The step counts as one progress increment whether or not any files were copied.
        ProgressBar.IncProgressBar(1)

    End Sub

    Private Sub InstallCompFiles(ByRef sName As String)
        Dim sFolder_Compatibility2 As String

        ' Each compatibility set is a folder named after it under sFolder_Compatibility, holding
        ' scenery and texture subfolders.
        sFolder_Compatibility2 = sFolder_Compatibility & "\" & sName

        CopyFiles(sFolder_Compatibility2 & "\scenery", sFolder_Main_Scenery, "", False)
        CopyFiles(sFolder_Compatibility2 & "\texture", sFolder_Main_Texture, "", False)

    End Sub

    Private Sub InstallMiscFiles()
        ProgressBar.UpdateProgressBar(-1, -1, "Installing miscellaneous files")

        Dim sFolder_SE As String

        ' Effects come from the archive's Pv2 folder for a PV2 install and from sFolder_Unique
        ' otherwise. The archive's shared Effects folder is copied second.
        If (sVer = VER_PV2) Then sFolder_SE = sFolder_Archive & "\Pv2" Else sFolder_SE = sFolder_Unique

        CopyFiles(sFolder_SE & "\Effects", sFolder_FS & "\Effects", "", False)
        CopyFiles(sFolder_Archive & "\Effects", sFolder_FS & "\Effects", "", False)


        'Copy Additional Data files
        CopyFileToFolder(ADDON_NAME & " User Manual.pdf", sFolder_Install, False)
        CopyFileToFolder(sFolder_Archive & "\halo.bmp", sFolder_Install, False)
        CopyFileToFolder(sFolder_Archive & "\EULA.txt", sFolder_Install, False)
        CopyFileToFolder(sFolder_Archive & "\KillMipmaps.exe", sFolder_Install, False)
        CopyFileToFolder(sFolder_Archive & "\CheckforUpdate.exe", sFolder_Install, False)
        ' Copying config.dat leaves the install folder with the definition this installer read.
        CopyFileToFolder(sFolder_Archive & "\config.dat", sFolder_Install, False)

        ProgressBar.IncProgressBar(1)
    End Sub


    Private Sub InstallAI()
        ProgressBar.UpdateProgressBar(-1, -1, "Installing AI")

        ' Each custom AI option is passed with its box state; unchecked options are installed
        ' disabled rather than skipped.
        SaveAI(CUSTOM_AI_1, chkCustomAI_1.Checked)
        SaveAI(CUSTOM_AI_2, chkCustomAI_2.Checked)
        SaveAI(CUSTOM_AI_3, chkCustomAI_3.Checked)
        SaveAI(CUSTOM_AI_4, chkCustomAI_4.Checked)
        SaveAI(CUSTOM_AI_5, chkCustomAI_5.Checked)
        SaveAI(CUSTOM_AI_6, chkCustomAI_6.Checked)

    End Sub

    Private Sub SaveAI(ByVal sFolder_AI As String, ByVal bEnable As Boolean)

        Dim aFields() As String
        Dim aItems() As String
        Dim sPath_Main As String
        Dim sFolder_Airport As String
        Dim sFolder_Texture As String

        Dim sFolder_AC As String

        Dim sFile_new As String
        Dim sFile_old As String
        Dim sFile_Prop As String
        Dim i As Integer


        ' The option string is "name|airport folders|land class files", with comma-separated lists
        ' in the second and third fields. A string without "|" installs nothing but still advances
        ' the progress bar.
        If (sFolder_AI.IndexOf("|") >= 0) Then

            aFields = Split(sFolder_AI, "|")

            aItems = Split(aFields(1), ",")

            For Each sFolder_Airport In aItems
                sFolder_Airport = sFolder_Airport.Trim
                ' Each listed airport is a folder under the archive's AI folder.
                sFolder_AI = sFolder_Archive & "\AI\" & sFolder_Airport

                ' Only the first Traffic* file whose name contains "_" plus sVer_Install after its
                ' first character is taken; Exit For stops the search there.
                For Each sFile_new In My.Computer.FileSystem.GetFiles(sFolder_AI, FileIO.SearchOption.SearchAllSubDirectories, "Traffic*")
                    If (Path.GetFileName(sFile_new).IndexOf("_" & sVer_Install) > 0) Then
                        CopyFileToFolder(sFile_new, sFolder_Main_Scenery, (Not bEnable))
                        sFile_old = sFolder_Main_Scenery & "\" & GetLastPathElement(sFile_new)
                        ' Enabling restores an existing ".xxx" copy, while disabling always calls
                        ' DisableFile on the installed name.
                        If (bEnable) Then
                            If (FileExists(sFile_old & ".xxx", False)) Then ReEnableFile(sFile_old)
                        Else
                            DisableFile(sFile_old)
                        End If
                        Exit For
                    End If
                Next

                sFolder_AI = sFolder_AI & "\Aircraft"
                ' Aircraft are copied only when the option is enabled or save-all is checked, the
                ' source and target folders exist, and the aircraft box is both checked and
                ' enabled.
                If (bEnable Or chkSaveAll.Checked) = True Then
                    If (FolderExists(sFolder_AI, False)) Then
                        If (FolderExists(tbPath_AC.Text, False)) Then
                            If (chkInstallACs.Checked AndAlso chkInstallACs.Enabled) Then
                                For Each sFolder_AC In My.Computer.FileSystem.GetDirectories(sFolder_AI, FileIO.SearchOption.SearchTopLevelOnly)

                                    'Skip original CYBL AC folder if it already exists
                                    If (AIRPORT.Equals("CYBL")) Then
                                        ' Substring(8) needs names of at least 8 characters. A
                                        ' folder "ABCD_AI_Dash8" is skipped when the target
                                        ' already holds "CYBL_Dash8".
                                        If (FolderExists(tbPath_AC.Text & "\CYBL_" & Path.GetFileName(sFolder_AC).Substring(8), False)) Then Continue For
                                    End If


                                    sPath_Main = tbPath_AC.Text & "\" & Path.GetFileName(sFolder_AC)
                                    CopyFolder(sFolder_AC, sPath_Main, False)

                                    'Copy over necessary bmp files
                                    If (Not sVer_Install = VER_FS9) Then
                                        ' For every version except FS9, each "prop*_FSX.bmp"
                                        ' anywhere under the archive's AI folder replaces its
                                        ' plain-named counterpart in the aircraft's Texture
                                        ' folders.
                                        For Each sFile_Prop In My.Computer.FileSystem.GetFiles(sFolder_Archive & "\AI\", FileIO.SearchOption.SearchAllSubDirectories, "prop*_FSX.bmp")
                                            sFile_new = GetLastPathElement(sFile_Prop)
                                            ' Removing the last 8 characters drops "_FSX.bmp", so
                                            ' "prop1_FSX.bmp" maps to "prop1.bmp".
                                            sFile_old = sFile_new.Substring(0, sFile_new.Length - 8) & ".bmp"
                                            For Each sFolder_Texture In My.Computer.FileSystem.GetDirectories(sPath_Main, FileIO.SearchOption.SearchTopLevelOnly)
                                                ' "C:\A\Texture.1" gives "Texture.1".
                                                If (GetLastPathElement(sFolder_Texture).StartsWith("Texture", StringComparison.OrdinalIgnoreCase)) Then
                                                    If (FileExists(sFolder_Texture & "\" & sFile_old, False)) Then
                                                        CopyFileToFolder(sFile_Prop, sFolder_Texture, False)
                                                        ' The _FSX copy is renamed to the plain name, and
                                                        ' only in Texture folders that already contain that
                                                        ' plain-named file.
                                                        RenameFile(sFolder_Texture, GetLastPathElement(sFile_Prop), sFile_old)
                                                    End If
                                                End If
                                            Next
                                        Next
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Next

            'Disable land class files
            If (aFields.Count > 2) Then
                aItems = Split(aFields(2), ",")
                For Each sFile_old In aItems
                    i = sFile_old.IndexOf("*")
                    If (i > 0) Then
                        ' "*" becomes "_" plus sVer_Install. With sVer_Install "V", "LC*.bgl"
                        ' becomes "LC_V.bgl ", and the appended space keeps Substring valid when
                        ' "*" ends the name. A leading "*" is not replaced.
                        sFile_old = sFile_old.Substring(0, i) & "_" & sVer_Install & (sFile_old & " ").Substring(i + 1)
                    End If
                    sPath_Main = sFolder_Main_Scenery & "\" & sFile_old.Trim
                    If (FileExists(sPath_Main, False)) Then
                        DisableFile(sPath_Main)
                    End If
                Next
            End If
        End If


        ' Every call adds one step, so InstallAI always advances the bar by six.
        ProgressBar.IncProgressBar(1)

    End Sub

    Private Sub RestorePrevious()
        'Restore previous installation
        If (FolderExists(sFolder_bak, False)) Then
            ' Runs only when a backup folder exists; otherwise the installed files are left in
            ' place.
            ProgressBar.UpdateProgressBar(-1, -1, "Restoring installation")
            ' Installed folders and files are removed before the backup is copied back, so files
            ' the backup lacks do not survive the restore.
            DeleteFolder(sFolder_Main, False)
            DeleteFolder(sFolder_Landclass, False)
            DeleteFolder(sFolder_Compatibility, False)
            DeleteFolder(sFolder_OptionalScenery, False)
            DeleteFolder(tbPath_VIVA.Text, False)
            DeleteFile(sFolder_Install & "\" & ADDON_NAME & " User Manual.pdf")
            DeleteFile(sFolder_Install & "\halo.bmp")
            DeleteFile(sFolder_Install & "\EULA.txt")
            DeleteFolder(sFolder_Install & "\AI", False)
            DeleteFolder(sFolder_Install & "\Tools", False)

            CopyFolder(sFolder_bak, sFolder_Install, False)

            'SWS Files
            DeleteFolder(sFolder_Install & "\SWS", False)
            CopyFiles(sFolder_bak & "\SWS", sFolder_SWS, "*.*", False)

            ProgressBar.IncProgressBar(1)
        End If
    End Sub


    Private Sub Form_MouseClick(sender As Object, e As EventArgs) Handles Me.MouseClick
        ' Taking focus raises GotFocus, which Form_Activated also handles, so clicking the form
        ' re-runs EnableControls.
        Me.Focus()
    End Sub

    Private Sub Form_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.GotFocus
        ' The control states are re-evaluated every time the form is activated or gains focus.
        EnableControls()
    End Sub

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim file_Contents As StreamReader = Nothing
        Dim sPath_Delete As String

        ' Any running KillMipmaps process is ended whether or not temporary files are deleted.
        Close_KillMipmaps()

        If (chkDelTemp.Checked) Then
            Try
                ' Contents.txt is opened relative to the current directory, which Form_Load took
                ' as the archive folder.
                file_Contents = My.Computer.FileSystem.OpenTextFileReader("Contents.txt", System.Text.Encoding.Default)

                Do While (Not file_Contents.EndOfStream)
                    sPath_Delete = file_Contents.ReadLine().Trim

                    ' An entry containing "." is treated as a file; Contents.txt and Installer.exe
                    ' are kept while the list is still being read.
                    If (sPath_Delete.Contains(".")) Then
                        If (Not sPath_Delete.Equals("Contents.txt", StringComparison.OrdinalIgnoreCase) AndAlso _
                                    Not sPath_Delete.Equals("Installer.exe", StringComparison.OrdinalIgnoreCase)) Then
                            DeleteFile(sFolder_Archive & sPath_Delete)
                        End If
                    Else
                        ' A folder entry deletes only its first segment, so "AI\CYYJ" removes the
                        ' archive's whole AI folder.
                        If (sPath_Delete <> "") Then DeleteFolder(sFolder_Archive & sPath_Delete.Substring(0, (sPath_Delete & "\").IndexOf("\")), False)
                    End If
                Loop

                ' The reader is closed before Contents.txt itself is deleted, since the file is
                ' still open until then.
                file_Contents.Close()
                file_Contents.Dispose()
                DeleteFile(sFolder_Archive & "Contents.txt")

            Catch ex As Exception
                ' The first failure stops processing, so entries after it are not deleted and
                ' Contents.txt remains.
                MsgBox("Unable to read file list (""Contents.txt"") or to clear one or more temporary files." & vbCrLf & vbCrLf & ex.Message,
                            MsgBoxStyle.OkOnly)
                If (file_Contents IsNot Nothing) Then
                    file_Contents.Close()
                    file_Contents.Dispose()
                End If
            End Try
        End If

        End

    End Sub
#End Region

#Region "Library Functions"

    ''' <summary>
    ''' Search for scenery library file for FS9, FSX and Pv2
    ''' </summary>
    ''' <returns>Full path name of scenery library file</returns>
    ''' <remarks>Selects the most recently modified, single file if more than one is found</remarks>
    Private Function FindSceneryLibrary() As String
        Dim dtFile As Date
        Dim dtFile_Latest As Date
        Dim List_Files As New List(Of String)
        Dim sPath As String = ""
        Dim sPath_Latest As String

        ' For FS9 the library is scenery.cfg directly inside sPath_FS9; any other choice searches
        ' the application-data folders.
        If (rbFS9.Checked And sPath_FS9 <> "") Then
            sPath = sPath_FS9 & "\scenery.cfg"
            If (Not FileExists(sPath, False)) Then sPath = ""

        Else
            If (rbFSX.Checked And sPath_FSX <> "") Or (rbPv1.Checked And sPath_Pv1 <> "") Or (rbPv2.Checked And sPath_Pv2 <> "") Then

                sPath = ""
                sPath_Latest = ""
                ' Starting from DateTime(0) ensures the first file found counts as the latest.
                dtFile_Latest = New DateTime(0)

                For i As Integer = 0 To 2
                    Try
                        Select Case i
                            Case 0 : sPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                            Case 1 : sPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                            Case 2 : sPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
                        End Select

                        If (rbFSX.Checked) Then
                            sPath &= "\Microsoft\FSX\scenery.cfg"
                        Else
                            If (rbPv1.Checked) Then
                                sPath &= "\Lockheed Martin\Prepar3d\scenery.cfg"
                            Else
                                If (rbPv2.Checked) Then
                                    sPath &= "\Lockheed Martin\Prepar3d v2\scenery.cfg"
                                End If
                            End If
                        End If

                        If (FileExists(sPath, False)) Then
                            dtFile = My.Computer.FileSystem.GetFileInfo(sPath).LastWriteTime
                            If (dtFile > dtFile_Latest) Then
                                dtFile_Latest = dtFile
                                sPath_Latest = sPath
                            End If

                            ' A copy in the common application-data folder ends the search at once
                            ' and is not listed. Only the two per-user folders can therefore make
                            ' the list exceed one entry.
                            If (i = 0) Then Exit For
                            List_Files.Add(sPath & " (" & dtFile.ToString & ")")
                        End If
                    Catch

                    End Try
                Next

                sPath = sPath_Latest

                ' The prompt appears only once while bMsgIssued_SL stays True. Cancel returns "",
                ' which the caller treats as not found.
                If ((List_Files.Count > 1) And (Not (bMsgIssued_SL))) Then
                    If (MsgBox("More than one copy of the Scenery Library found.  The one most-recently modified will be updated", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel) Then
                        sPath = ""
                    Else
                        bMsgIssued_SL = True
                    End If
                End If
            Else
                sPath = ""
            End If
        End If

        If (sPath = "") Then MsgBox("Unable to locate " & If(rbFSX.Checked, VER_FSX, VER_FS9) & " Scenery Library")

        FindSceneryLibrary = sPath

    End Function

    ''' <summary>
    ''' Check for, create or delete scenery library entry
    ''' </summary>
    ''' <param name="sLocal">Scenery folder</param>
    ''' <param name="bCreate">Set true to create entry</param>
    ''' <param name="sName">Name to be used if new entry</param>
    ''' <returns>1: Entry found or library updated, 0: Entry not found, -1: Error</returns>
    Private Function SceneryLibrary(ByVal sLocal As String, bCreate As Boolean, sName As String, bDelete As Boolean, bEnable As Boolean) As Integer
        Dim i As Integer
        Dim iLayer_Max As Integer
        Dim iArea_Max As Integer
        Dim iArea As Integer
        Dim iEntry_Start As Integer
        Dim iEntry_End As Integer
        Dim sLine As String
        Dim sFile, sPath As String
        Dim aLines() As String = Nothing

        iArea_Max = 0
        iLayer_Max = 0

        sPath = FindSceneryLibrary()
        ' A missing library or an empty sLocal falls through to -1.
        If (sPath <> "" And sLocal <> "") Then
            If (ReadTextFile_Line(sPath, aLines)) Then
                ' 6 is the length of "[Area.", so Substring(6) starts at the area number.
                Const iArea_Val As Integer = 6

                iArea = -1
                iEntry_Start = -1

                For i = 0 To aLines.Length - 1
                    sLine = aLines(i).Trim()
                    If (sLine.TrimStart.StartsWith("[Area.", StringComparison.OrdinalIgnoreCase)) Then
                        iArea = i
                        ' "[Area.012]" gives Val("012]") = 12, so iArea_Max holds the highest area
                        ' number in the file.
                        iArea_Max = Math.Max(iArea_Max, CInt(Val(sLine.Substring(iArea_Val)))) 'Find highest area number currently being used
                    Else
                        If (sLine.TrimStart.StartsWith("Local", StringComparison.OrdinalIgnoreCase)) Then
                            sFile = GetStringValue(sLine, False)
                            ' A Local value matches when it, or the same value under sPath_FS,
                            ' begins with sLocal. Relative and absolute entries are both found,
                            ' including subfolders.
                            If (sFile.StartsWith(sLocal, StringComparison.OrdinalIgnoreCase) OrElse (sPath_FS & "\" & sFile).StartsWith(sLocal, StringComparison.OrdinalIgnoreCase)) Then 'Found scenery folder
                                If (bDelete And iArea >= 0) Then 'Delete this entry
                                    ' The inner loop blanks the matched header and every following
                                    ' line up to the next "[Area." or the end of the file.
                                    ' iEntry_Start records the first such position.
                                    iEntry_End = iArea + 1
                                    Do While iEntry_End < aLines.Length AndAlso Not aLines(iEntry_End).TrimStart.StartsWith("[Area.", StringComparison.OrdinalIgnoreCase)
                                        If (iEntry_Start = -1) Then iEntry_Start = iEntry_End
                                        iEntry_End = iArea
                                        Do
                                            aLines(iEntry_End) = ""
                                            iEntry_End = iEntry_End + 1

                                            If (iEntry_End >= aLines.Length) Then Exit Do 'Reached the end of the file
                                        Loop Until aLines(iEntry_End).TrimStart.StartsWith("[Area.", StringComparison.OrdinalIgnoreCase) 'Reached start of next entry
                                        Exit Do
                                    Loop

                                    ' Resuming at iEntry_End - 1 lets Next land on the following
                                    ' header.
                                    i = iEntry_End - 1
                                Else
                                    ' Only an exact match reports found. With bCreate the scan
                                    ' does not stop, and a new entry is appended anyway.
                                    If (sLocal.Equals(sFile, StringComparison.OrdinalIgnoreCase) OrElse sLocal.Equals(sPath_FS & "\" & sFile, StringComparison.OrdinalIgnoreCase)) Then
                                        If (Not bCreate) Then Return 1
                                    End If
                                End If
                            End If
                        Else
                            If (bCreate) Then
                                If (sLine.TrimStart.StartsWith("Layer", StringComparison.OrdinalIgnoreCase)) Then
                                    ' Layer numbers are collected only when creating, so the new
                                    ' entry can go one layer above the highest.
                                    iLayer_Max = Math.Max(iLayer_Max, CInt(GetNumericValue(sLine, False)))
                                End If
                            End If
                        End If
                    End If
                Next
                If (bCreate) Then
                    ' An entry under the simulator folder is written relative to it: with sPath_FS
                    ' "C:\Sim", "C:\Sim\Addon\X" becomes "Addon\X".
                    If (sLocal.StartsWith(sPath_FS)) Then
                        sLocal = sLocal.Substring(sPath_FS.Length + 1).TrimEnd
                    End If
                    ' With iArea_Max 12 and iLayer_Max 40, the new entry is "[Area.013]" with
                    ' "Layer=41".
                    sFile = vbCrLf & "[Area." & Format(iArea_Max + 1, "#000") & "]" & vbCrLf &
                            "Title=" & sName & vbCrLf &
                            "Local=" & sLocal & vbCrLf &
                            "Active=" & If(bEnable, "TRUE", "FALSE") & vbCrLf &
                            "Required=FALSE" & vbCrLf &
                            "Layer=" & (iLayer_Max + 1).ToString & vbCrLf
                    ' The entry is appended to the end of the file; the earlier lines are not
                    ' rewritten.
                    If (WriteTextFile(sPath, sFile, True, Nothing)) Then
                        Return 1
                    Else
                        Return -1
                    End If
                Else
                    If (bDelete And iEntry_Start >= 0) Then
                        'Shift remaining lines down
                        iEntry_End = iEntry_Start
                        For i = iEntry_Start To aLines.Length - 1
                            ' A line is kept if it is the first, non-blank, or follows a non-blank
                            ' line, so the blanked entry collapses to at most one empty line.
                            If (i = 0 Or aLines(i).Trim <> "" Or aLines(i - 1).Trim <> "") Then
                                aLines(iEntry_End) = aLines(i)
                                iEntry_End += 1
                            End If
                        Next

                        ' The array is cut to the kept lines before the file is rewritten.
                        ReDim Preserve aLines(0 To iEntry_End - 1)

                        DeleteFile(sPath)

                        If (WriteTextFile(sPath, Join(aLines, vbCrLf), False, Nothing)) Then
                            Return 1
                        Else
                            Return -1
                        End If
                    Else
                        ' 0 means no exact match was found, or a delete found nothing to remove.
                        Return 0
                    End If
                End If
            End If
        End If

        Return -1
    End Function

    Friend Sub Close_KillMipmaps()
        Dim proc As Process

        ' Every process named KillMipmaps is ended. Failures, such as a process that has already
        ' exited, are ignored.
        For Each proc In Process.GetProcessesByName("KillMipmaps")
            Try
                proc.Kill()
            Catch

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Read string value from scenery library entry line
    ''' </summary>
    ''' <param name="sLine">Line to be interpreted</param>
    ''' <returns>String value</returns>
    Friend Function GetStringValue(ByVal sLine As String, Optional bQuoted As Boolean = False) As String
        Dim iStart As Integer
        Dim iEnd As Integer

        ' Without "=", iStart stays -1 and iEnd 0, so "" is returned.
        iStart = sLine.IndexOf("=")
        If (iStart >= 0) Then
            sLine = sLine.Substring(iStart + 1).Trim
            iStart = 0
            If (bQuoted) Then
                If (sLine.StartsWith("""")) Then
                    iStart = 1
                    ' For "Title= "A B" x", iEnd is 4 and "A B" is returned. A missing closing
                    ' quote gives iEnd 0 and returns "", as does a quoted read of an unquoted
                    ' value.
                    iEnd = sLine.Substring(1).IndexOf("""") + 1
                End If
            Else
                iEnd = sLine.Length
            End If
        End If

        If (iStart >= 0 And iEnd > iStart) Then Return sLine.Substring(iStart, iEnd - iStart).Trim
        Return ""

    End Function

    ''' <summary>
    ''' Read numeric value from scenery library entry line
    ''' </summary>
    ''' <param name="sLine">Line to be interpreted</param>
    ''' <returns>Numeric value</returns>
    Friend Function GetNumericValue(ByRef sLine As String, Optional bQuoted As Boolean = False) As Double
        ' Val reads the leading number, so "Layer=12 x" gives 12 and a value without digits gives
        ' 0.
        Return (Val(GetStringValue(sLine, bQuoted)))
    End Function

    ''' <summary>
    ''' Strip path from file or folder
    ''' </summary>
    ''' <param name="sPath">Full path name</param>
    ''' <returns>Last element only</returns>
    Friend Function GetLastPathElement(ByRef sPath As String) As String
        Dim i As Integer

        ' "C:\A\b.bmp" gives "b.bmp", and "a/b" gives "b".
        i = sPath.LastIndexOfAny({"\"c, "/"c})
        ' With no separator, the text after a drive colon is returned, so "C:file" gives "file".
        ' With neither, the whole string is returned.
        If (i < 0) Then i = sPath.IndexOf(":")

        Return (sPath.Substring(i + 1))

    End Function

    Friend Function ReadTextFile_Line(sPath As String, ByRef sFile() As String) As Boolean

        If (My.Computer.FileSystem.FileExists(sPath)) Then
            Try
                ' Lines are split only on CR+LF, so a file using bare LF line ends comes back as
                ' one element.
                sFile = Split(My.Computer.FileSystem.ReadAllText(sPath, System.Text.Encoding.Default), vbCrLf)
                Return True
            Catch ex As Exception
                MsgBox("Unable to read " & sPath & vbCrLf & vbCrLf & ex.Message)
            End Try
        End If
        Return False
    End Function

    ''' <summary>
    ''' Lines are appended to listFile without clearing it. The result is 1 when read, 0 when the
    ''' file is missing and -1 on error.
    ''' </summary>
    Friend Function ReadTextFile_List(ByVal sPath As String, ByRef listFile As List(Of String)) As Integer
        Dim file_In As StreamReader = Nothing

        If (FileExists(sPath, False)) Then
            Try
                file_In = My.Computer.FileSystem.OpenTextFileReader(sPath, System.Text.Encoding.Default)

                Do While Not file_In.EndOfStream
                    listFile.Add(file_In.ReadLine().Trim)
                Loop

                Return 1
            Catch ex As Exception
                MsgBox("Unable to read " & sPath & vbCrLf & vbCrLf & ex.Message)
                Return -1
            Finally
                ' The Finally block closes the reader on both the success and the error path,
                ' after the return value is set.
                If (file_In IsNot Nothing) Then
                    file_In.Close()
                    file_In.Dispose()
                End If
            End Try
        Else
            Return 0
        End If

    End Function

#End Region

End Class
