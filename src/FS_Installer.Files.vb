' Provides the installer form's file and folder helpers, its zip extraction, and the lookup of the
' simulator configuration. Most helpers wrap My.Computer.FileSystem, check that the source exists
' first, and either return a Boolean or a 1/0/-1 status, showing a MsgBox only when bMsg is set.
' Files are disabled by adding a ".xxx" suffix and re-enabled by removing it, and CopyFiles can
' disable each copy as it goes. Zip extraction skips any entry whose resolved path would land
' outside the target folder. The rbFS9/rbFSX/rbPv1/rbPv2 radio buttons pick the simulator:
' GetCfgFilePath uses that choice to find the cfg file, and GetAircraftTopFolders reads aircraft
' root folders from that file.
Imports System.IO
Imports Ionic.Zip

Partial Public Class FS_Installer
    Inherits System.Windows.Forms.Form

#Region "File & Folder methods"

    ''' <summary>
    ''' Has no Catch, only a Finally, so a failed probe or write reaches the caller as an exception
    ''' instead of as False. When enc is supplied it is used as is and the existing file is never
    ''' examined.
    ''' </summary>
    Friend Function WriteTextFile(ByVal sPath As String, ByRef sFile As String, _
                                  ByRef bAppend As Boolean, ByVal enc As System.Text.Encoding) _
                                  As Boolean

        Dim fs As System.IO.FileStream = Nothing
        ' The upper bound 3 gives a four-byte buffer, indices 0 to 3.
        Dim arrBytes(3) As Byte

        WriteTextFile = False

        Try
            If enc Is Nothing Then

                ' force new files to be written in ASCII instead of Unicode
                enc = System.Text.Encoding.Default

                ' Only an existing file is probed. A new file keeps Encoding.Default.
                If FileExists(sPath, False) Then

                    ' set encoding
                    fs = New FileStream(sPath, FileMode.Open, FileAccess.Read, FileShare.Read)

                    If fs.CanSeek Then
                        ' A file shorter than four bytes, or a short read, leaves the encoding at
                        ' Default.
                        If fs.Read(arrBytes, 0, 4) = 4 Then
                            ' If the first bytes match any of the listed signatures, the text is
                            ' written with Encoding.Unicode.
                            If (arrBytes(0) = 239 And arrBytes(1) = 187 And arrBytes(2) = 191) _
                            Or (arrBytes(0) = 255 And arrBytes(1) = 254) _
                            Or (arrBytes(0) = 254 And arrBytes(1) = 255) _
                            Or (arrBytes(0) = 0 And arrBytes(1) = 0 And arrBytes(2) = 254 And arrBytes(3) = 255) Then
                                enc = System.Text.Encoding.Unicode
                            End If
                            ' The read handle is closed here so that WriteAllText can open the
                            ' same file for writing. The stream was opened with FileShare.Read,
                            ' which allows readers only.
                            fs.Close()
                        End If
                    End If
                End If

            End If

            My.Computer.FileSystem.WriteAllText(sPath, sFile, bAppend, enc)
            WriteTextFile = True

        Finally
            ' Runs on every exit, including exceptions. Calling Close again on a stream that is
            ' already closed is harmless.
            If fs IsNot Nothing Then fs.Close()
        End Try

    End Function

    ''' <summary>
    ''' Returns True only for an existing file. bMsg decides whether a missing file or an access
    ''' error is reported. sPath is ByRef but is never changed.
    ''' </summary>
    Friend Function FileExists(ByRef sPath As String, ByVal bMsg As Boolean) As Boolean

        Try
            If My.Computer.FileSystem.FileExists(sPath) = False Then
                If bMsg Then MsgBox("Can't find file """ & sPath & """")
                Return False
            End If
            Return True
        Catch ex As Exception
            If bMsg Then MsgBox("Unable to access file." & vbCrLf & vbCrLf & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Mirrors FileExists for directories, with the same bMsg reporting.
    ''' </summary>
    Friend Function FolderExists(ByRef sFolder As String, ByVal bMsg As Boolean) As Boolean

        Try
            If My.Computer.FileSystem.DirectoryExists(sFolder) = False Then

                If bMsg Then MsgBox("Can't find folder """ & sFolder & """")
                Return False
            End If
            Return True
        Catch ex As Exception
            If bMsg Then MsgBox("Unable to access folder." & vbCrLf & vbCrLf & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns 1 after copying, overwriting any file of the same name; 0 when the source is missing
    ''' and bMsg is set; and -1 on an exception, whose message is shown whatever bMsg is. If the
    ''' source is missing and bMsg is False, neither branch returns, so the Integer default of 0
    ''' comes back.
    ''' </summary>
    Friend Function CopyFileToFolder(ByVal sFile_Source As String, ByVal sFolder_Dest As String, ByVal bMsg As Boolean) As Integer

        Try
            If FileExists(sFile_Source, False) Then
                My.Computer.FileSystem.CopyFile(sFile_Source, sFolder_Dest & "\" & GetLastPathElement(sFile_Source), True)
                Return 1
            ElseIf bMsg Then
                MsgBox("File """ & sFile_Source & """ not found.")
                Return 0
            End If
        Catch ex As Exception
            MsgBox("Unable to copy files """ & sFile_Source & """." & vbCrLf & vbCrLf & ex.Message)
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Returns False without a message when the source folder is missing. The first copy or disable
    ''' failure ends the loop with a message and False, and files copied before it stay in place.
    ''' With bDisable, each destination copy, not the source, gets the ".xxx" suffix.
    ''' </summary>
    Friend Function CopyFiles(ByRef sFolder_Source As String, ByVal sFolder_Dest As String, _
                              ByVal sWildcards As String, ByVal bDisable As Boolean) As Boolean

        ' Copies files matching sWildcards from the top level of sFolder_Source to sFolder_Dest.

        Dim sPath_Source As String
        Dim sPath_Dest As String

        CopyFiles = False

        If My.Computer.FileSystem.DirectoryExists(sFolder_Source) Then

            ' An empty pattern means every file.
            If sWildcards = "" Then sWildcards = "*.*"

            Try

                For Each sPath_Source In My.Computer.FileSystem.GetFiles(sFolder_Source, FileIO.SearchOption.SearchTopLevelOnly, sWildcards)

                    sPath_Dest = sFolder_Dest & "\" & GetLastPathElement(sPath_Source)
                    My.Computer.FileSystem.CopyFile(sPath_Source, sPath_Dest, True)

                    If bDisable Then DisableFile(sPath_Dest)

                Next
                CopyFiles = True

            Catch ex As Exception
                MsgBox("Unable to copy files." & vbCrLf & vbCrLf & ex.Message)
            End Try

        End If

    End Function

    ''' <summary>
    ''' The leading "\" added before LastIndexOf shifts the index by one, so Substring starts just
    ''' after the last separator. For "C:\a\b.txt" the index is 5 and the name is "b.txt"; a path
    ''' with no separator gives index 0, which keeps the whole name. A missing source is skipped
    ''' silently, and an existing target is overwritten.
    ''' </summary>
    Private Sub MoveFile(ByVal sPath As String, ByVal sFolder_Dest As String)

        If My.Computer.FileSystem.FileExists(sPath) Then
            My.Computer.FileSystem.MoveFile(sPath, sFolder_Dest & "\" & sPath.Substring(("\" & sPath).LastIndexOf("\")), True)
        End If

    End Sub

    ''' <summary>
    ''' Moves top-level files only. An empty mask means every file.
    ''' </summary>
    Private Sub MoveFiles(ByVal sFolder_Source As String, ByVal sFolder_Dest As String, ByVal sMask As String)

        Dim sPath As String

        If My.Computer.FileSystem.DirectoryExists(sFolder_Source) Then

            If sMask = "" Then sMask = "*.*"

            ' add files
            For Each sPath In My.Computer.FileSystem.GetFiles(sFolder_Source, FileIO.SearchOption.SearchTopLevelOnly, sMask)
                MoveFile(sPath, sFolder_Dest)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Merges the source into the destination and overwrites files of the same name. Returns True
    ''' only on success. A missing source returns False, with a message only when bMsg is set, but
    ''' an exception's message is shown regardless of bMsg.
    ''' </summary>
    Friend Function CopyFolder(ByRef sFolder_Source As String, ByVal sFolder_Dest As String, ByVal bMsg As Boolean) As Boolean

        CopyFolder = False

        Try
            If FolderExists(sFolder_Source, False) Then
                My.Computer.FileSystem.CopyDirectory(sFolder_Source, sFolder_Dest, True)
                Return True
            ElseIf bMsg Then
                MsgBox("Folder """ & sFolder_Source & """ not found.")
            End If
        Catch ex As Exception
            MsgBox("Unable to copy folder """ & sFolder_Source & """." & vbCrLf & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Enumerates subfolders at every depth that match the mask and copies each one to the same
    ''' relative place under sFolder_Dest. Files lying directly in sFolder_Source are not copied.
    ''' With bPB, the progress bar advances once per folder.
    ''' </summary>
    Friend Sub CopyFolders(ByVal sFolder_Source As String, ByVal sFolder_Dest As String, _
                           ByVal sMask As String, ByVal bPB As Boolean)

        Dim sPath As String

        If FolderExists(sFolder_Source, False) Then

            If sMask = "" Then sMask = "*"

            ' add folders
            For Each sPath In My.Computer.FileSystem.GetDirectories(sFolder_Source, FileIO.SearchOption.SearchAllSubDirectories, sMask)

                ' The relative part is found by cutting sFolder_Source's length off the front.
                ' Source "C:\s" and subfolder "C:\s\x\y" give sFolder_Dest & "\x\y".
                CopyFolder(sPath, sFolder_Dest & sPath.Substring(sFolder_Source.Length), False)
                If bPB Then My.Forms.ProgressBar.IncProgressBar(1)

            Next

        End If

    End Sub

    ''' <summary>
    ''' Moves the top-level subfolders first, merging them with overwrite, and then the top-level
    ''' files. sFolder_Source itself is not removed. There is no Try, so failures propagate to the
    ''' caller.
    ''' </summary>
    Friend Sub MoveFolder(ByRef sFolder_Source As String, ByVal sFolder_Dest As String)

        Dim sFolder As String
        Dim sFile As String
        Dim sFolderBase As String

        If FolderExists(sFolder_Source, False) Then

            For Each sFolder In My.Computer.FileSystem.GetDirectories(sFolder_Source, FileIO.SearchOption.SearchTopLevelOnly)
                sFolderBase = GetLastPathElement(sFolder)
                My.Computer.FileSystem.MoveDirectory(sFolder, sFolder_Dest & "\" & sFolderBase, True)
            Next

            ' move files to Dest
            For Each sFile In My.Computer.FileSystem.GetFiles(sFolder_Source, FileIO.SearchOption.SearchTopLevelOnly)
                MoveFile(sFile, sFolder_Dest)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Overloads the Friend RenameFile below, and the two are told apart by argument count. Any
    ''' file already named sName_New is deleted first so the rename cannot fail on it. Nothing
    ''' happens if the old file is missing.
    ''' </summary>
    Private Sub RenameFile(ByVal sFolder As String, ByVal sName_Old As String, ByRef sName_New As String)

        If FileExists(sFolder & "\" & sName_Old, False) Then

            DeleteFile(sFolder & "\" & sName_New)
            My.Computer.FileSystem.RenameFile(sFolder & "\" & sName_Old, sName_New)

        End If

    End Sub

    ''' <summary>
    ''' A missing file is ignored. Any other failure propagates.
    ''' </summary>
    Private Sub DeleteFile(ByVal sPath As String)

        If My.Computer.FileSystem.FileExists(sPath) Then _
            My.Computer.FileSystem.DeleteFile(sPath)

    End Sub

    ''' <summary>
    ''' Deletes top-level matches only. An empty mask means every file.
    ''' </summary>
    Private Sub DeleteFiles(ByVal sFolder As String, ByVal sMask As String)

        Dim sPath As String

        If My.Computer.FileSystem.DirectoryExists(sFolder) Then

            If sMask = "" Then sMask = "*.*"

            For Each sPath In My.Computer.FileSystem.GetFiles(sFolder, FileIO.SearchOption.SearchTopLevelOnly, sMask)
                My.Computer.FileSystem.DeleteFile(sPath)
            Next

        End If

    End Sub

    ''' <summary>
    ''' The check folder is searched recursively, but only each file's name is used. So
    ''' "C:\chk\sub\a.dll" deletes sFolder_Delete &amp; "\a.dll", directly in sFolder_Delete. The
    ''' kept leading "\" means sFolder_Delete is expected without a trailing separator.
    ''' </summary>
    Private Sub DeleteCorrespondingFiles(ByVal sFolder_Delete As String, ByVal sFolder_Check As String, ByVal sMask As String)

        ' deletes all files in sFolder_Delete if there is a corresponding file in sFolder_Check

        Dim sPath_Check As String

        ' delete matching files

        If My.Computer.FileSystem.DirectoryExists(sFolder_Check) Then

            If sMask = "" Then sMask = "*.*"

            For Each sPath_Check In My.Computer.FileSystem.GetFiles(sFolder_Check, FileIO.SearchOption.SearchAllSubDirectories, sMask)
                DeleteFile(sFolder_Delete & sPath_Check.Substring(sPath_Check.LastIndexOf("\")))
            Next

        End If

    End Sub

    ''' <summary>
    ''' Returns True when the folder was deleted or did not exist. It returns False only when the
    ''' deletion throws.
    ''' </summary>
    Friend Function DeleteFolder(ByVal sFolder As String, ByVal bMsg As Boolean) As Boolean

        DeleteFolder = False

        Try
            If FolderExists(sFolder, False) Then _
                My.Computer.FileSystem.DeleteDirectory(sFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Return True
        Catch ex As Exception
            If bMsg Then MsgBox("Unable to delete folder """ & sFolder & """." & vbCrLf & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' A name that already ends in ".xxx" is left alone, so the suffix is never doubled.
    ''' </summary>
    Private Sub DisableFile(ByVal sPath As String)

        If sPath.EndsWith(".xxx", StringComparison.OrdinalIgnoreCase) = False _
        AndAlso My.Computer.FileSystem.FileExists(sPath) Then
            DeleteFile(sPath & ".xxx")
            ' RenameFile takes a bare name, hence the last path element. Any existing .xxx copy is
            ' deleted first so the rename does not fail.
            My.Computer.FileSystem.RenameFile(sPath, GetLastPathElement(sPath) & ".xxx")
        End If

    End Sub

    ''' <summary>
    ''' Accepts either the plain or the ".xxx" path. For example, "a.dll.xxx" is cut to "a.dll", 4
    ''' characters shorter. The rename back happens only when the plain file is absent and the
    ''' disabled one exists, so an enabled file is never overwritten.
    ''' </summary>
    Private Sub ReEnableFile(ByVal sPath As String)

        If sPath.EndsWith(".xxx", StringComparison.OrdinalIgnoreCase) Then sPath = sPath.Substring(0, sPath.Length - 4)
        If Not My.Computer.FileSystem.FileExists(sPath) And My.Computer.FileSystem.FileExists(sPath & ".xxx") Then _
            My.Computer.FileSystem.RenameFile(sPath & ".xxx", GetLastPathElement(sPath))

    End Sub

    ''' <summary>
    ''' A missing folder counts as empty. Files are counted at every depth, so a folder holding only
    ''' empty subfolders is also empty. An access error returns False.
    ''' </summary>
    Private Function FolderEmpty(ByVal sFolder As String, ByVal bMsg As Boolean) As Boolean

        If FolderExists(sFolder, False) Then

            Try
                Return (My.Computer.FileSystem.GetFiles(sFolder, FileIO.SearchOption.SearchAllSubDirectories).Count = 0)
            Catch ex As Exception
                If bMsg Then MsgBox("Unable to access folder." & vbCrLf & vbCrLf & ex.Message)
                Return False
            End Try

        Else

            Return True

        End If

    End Function

    ''' <summary>
    ''' Copies to sPath &amp; ".bak", overwriting any earlier backup. An empty path or a missing
    ''' file still returns True. Only a failed copy gives False and a message.
    ''' </summary>
    Friend Function BackupFile(ByRef sPath As String) As Boolean

        Try
            If sPath <> "" Then
                If My.Computer.FileSystem.FileExists(sPath) Then
                    My.Computer.FileSystem.CopyFile(sPath, sPath & ".bak", True)
                End If
            End If
            Return True
        Catch ex As Exception
            MsgBox("Unable to write " & sPath & vbCrLf & vbCrLf & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns 1 when renamed and 0 when the source is missing. It returns -1 when the rename
    ''' throws. An existing file named sName_New in the same folder is deleted first, outside the
    ''' Try, so a failure there propagates instead of giving -1.
    ''' </summary>
    Friend Function RenameFile(ByVal sPath_Old As String, ByRef sName_New As String) As Integer

        RenameFile = 0

        If FileExists(sPath_Old, False) Then
            DeleteFile(Path.GetDirectoryName(sPath_Old) & "\" & sName_New)
            Try
                My.Computer.FileSystem.RenameFile(sPath_Old, sName_New)
                RenameFile = 1
            Catch ex As Exception
                MsgBox("Unable to rename " & sPath_Old & vbCrLf & vbCrLf & ex.Message)
                RenameFile = -1
            End Try
        End If

    End Function

    ''' <summary>
    ''' The separator itself is dropped, so the result never ends with it. "C:\x.txt" gives "C:".
    ''' </summary>
    Friend Function GetFileFolder(ByRef sPath As String) As String

        Dim i As Integer

        ' "C:\a\b.txt" gives "C:\a", and "C:b.txt" gives "C". A path with neither a separator nor
        ' ":" gives "".
        i = sPath.LastIndexOfAny({"\"c, "/"c})
        If i < 0 Then i = sPath.IndexOf(":")
        If i >= 0 Then
            Return sPath.Substring(0, i)
        Else
            Return ""
        End If

    End Function

#End Region

#Region "Zipping & Unzipping"

    ''' <summary>
    ''' bCheckContents is passed straight to ZipFile.IsZipFile. Returns False silently unless bMsg
    ''' is set.
    ''' </summary>
    Friend Function IsZip(ByVal sFile As String, ByVal bCheckContents As Boolean, ByVal bMsg As Boolean) As Boolean

        IsZip = False

        Try
            If FileExists(sFile, False) AndAlso ZipFile.IsZipFile(sFile, bCheckContents) Then
                Return True
            ElseIf bMsg Then
                MsgBox("The file """ & sFile & """ does not exist or is not a valid .zip file")
            End If
        Catch ex As Exception
            If bMsg Then MsgBox("Unable to test file """ & sFile & """." & vbCrLf & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns 1 if at least one entry was extracted, and 0 if the file is missing or no entry
    ''' passes IsEntryInsideFolder. Entries that fail the check are skipped without notice. Any
    ''' exception gives -1, and entries extracted before it remain. The Using block disposes the
    ''' archive on every path.
    ''' </summary>
    Friend Function UnzipFile(ByVal sFile_Compressed As String, ByVal sFolder As String, ByVal bMsg As Boolean) As Integer

        ' extracts sFile_Compressed to sFolder

        Dim zEntry As ZipEntry

        UnzipFile = 0

        If FileExists(sFile_Compressed, bMsg) Then
            Try
                Using zip As ZipFile = ZipFile.Read(sFile_Compressed)
                    For Each zEntry In zip
                        If IsEntryInsideFolder(sFolder, zEntry.FileName) Then
                            zEntry.Extract(sFolder)
                            UnzipFile = 1
                        End If
                    Next
                End Using
            Catch ex As Exception
                If bMsg Then MsgBox("Unable to unzip file """ & sFile_Compressed & """." & vbCrLf & vbCrLf & ex.Message)
                Return -1
            End Try
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Both paths are fully resolved, and an empty folder means the current directory. The
    ''' separator appended to the base stops a sibling from matching: with base "C:\out\", an entry
    ''' resolving to "C:\out2\x" fails StartsWith, and so does one whose ".." climbs out. The
    ''' comparison ignores case.
    ''' </summary>
    Private Function IsEntryInsideFolder(ByVal sFolder As String, ByVal sEntryName As String) As Boolean

        Dim sBase As String = Path.GetFullPath(If(String.IsNullOrEmpty(sFolder), ".", sFolder))
        If Not sBase.EndsWith(Path.DirectorySeparatorChar.ToString()) Then sBase &= Path.DirectorySeparatorChar
        Dim sTarget As String = Path.GetFullPath(Path.Combine(sBase, sEntryName))
        Return sTarget.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)

    End Function
#End Region

#Region "FS9 & FSX"

    ''' <summary>
    ''' Tries the user, common and local-user application data paths in turn. It cuts each back to
    ''' its AppData root, appends the simulator-specific cfg path, and returns the first path that
    ''' exists. When j reaches 4, the search ends with "".
    ''' </summary>
    Public Function GetCfgFilePath() As String

        Dim i As Integer
        Dim j As Integer

        ' check if FS9.cfg or FSX.cfg exists at various locations in case shell paths are screwed up and return full path if found

        Dim sSimName As String = ""
        If rbFS9.Checked Then
            sSimName = VER_FS9
        ElseIf rbFSX.Checked Then
            sSimName = VER_FSX
        ElseIf rbPv1.Checked Then
            sSimName = "Prepar3D"
        ElseIf rbPv2.Checked Then
            sSimName = "Prepar3D v2"
        End If

        ' get possible locations for cfg file

        j = 0
        GetCfgFilePath = ""

        Do
            Select Case j
                Case 0
                    GetCfgFilePath = Application.UserAppDataPath
                Case 1
                    GetCfgFilePath = Application.CommonAppDataPath
                Case 2
                    GetCfgFilePath = Application.LocalUserAppDataPath
                Case 4
                    GetCfgFilePath = ""
                    Exit Do
            End Select

            i = GetCfgFilePath.LastIndexOf("\Roaming\", StringComparison.OrdinalIgnoreCase)
            If i >= 0 Then
                GetCfgFilePath = (GetCfgFilePath & " ").Substring(0, i + 9).Trim
            Else
                i = GetCfgFilePath.LastIndexOf("\AppData\", StringComparison.OrdinalIgnoreCase)
                If i >= 0 Then
                    GetCfgFilePath = (GetCfgFilePath & " ").Substring(0, i + 9).Trim
                Else
                    i = GetCfgFilePath.LastIndexOf("\APPLICATION DATA\", StringComparison.OrdinalIgnoreCase)
                    If i >= 0 Then GetCfgFilePath = (GetCfgFilePath & " ").Substring(0, i + 18).Trim
                End If
            End If

            ' Because the test is i > 0, a marker at index 0 is treated as not found.
            If i > 0 Then

                ' FS9 and FSX use "Microsoft\<sim>\<sim>.cfg". Every other case, including no
                ' button checked and therefore an empty sSimName, uses "Lockheed
                ' Martin\<sim>\Prepar3D.cfg".
                If rbFS9.Checked Or rbFSX.Checked Then
                    GetCfgFilePath = GetCfgFilePath & "Microsoft\" & sSimName & "\" & sSimName & ".cfg"
                Else
                    GetCfgFilePath = GetCfgFilePath & "Lockheed Martin\" & sSimName & "\Prepar3D.cfg"
                End If


            Else

                GetCfgFilePath = ""

            End If

            ' FileExists("") is False, so an empty candidate moves on to the next j.
            If FileExists(GetCfgFilePath, False) Then Exit Do
            j += 1

        Loop

    End Function

    ''' <summary>
    ''' Clears the list first. FS9 needs no cfg and gets sPath_FS9 &amp; "\Aircraft" with result 1.
    ''' Otherwise the cfg lines are scanned only when ReadTextFile_List returns a positive value,
    ''' and a non-positive value is returned unchanged. After a scan, the result is 1 if any folder
    ''' was collected, else 0.
    ''' </summary>
    Friend Function GetAircraftTopFolders(ByRef listACTopFolders As List(Of String)) As Integer

        ' Get top aircraft folders from the [Main] section of the Cfg file
        '
        ' [Main]
        ' SimObjectPaths.0=C:\Program Files (x86)\Microsoft Games\Microsoft Flight Simulator X\AddonsFS9
        ' SimObjectPaths.1=C:\Program Files\MSFS9\Addon Scenery

        Dim sLine As String
        Dim i As Integer
        Dim j As Integer
        Dim listExisting As New List(Of String)

        GetAircraftTopFolders = 0

        listACTopFolders.Clear()

        If rbFS9.Checked Then

            listACTopFolders.Add(sPath_FS9 & "\Aircraft")
            GetAircraftTopFolders = 1

        Else

            GetAircraftTopFolders = ReadTextFile_List(GetCfgFilePath, listExisting)

            If GetAircraftTopFolders > 0 Then

                For i = 0 To listExisting.Count - 1

                    If listExisting(i).StartsWith("[Main]", StringComparison.OrdinalIgnoreCase) Then
                        For j = i + 1 To listExisting.Count - 1
                            sLine = listExisting(j)
                            ' The next section header ends [Main]. Together with the Exit For
                            ' below, only the first [Main] section is read.
                            If sLine.StartsWith("[") Then Exit For
                            If sLine.StartsWith("SimObjectPaths.", StringComparison.OrdinalIgnoreCase) Then
                                ' Takes the text after the first "=". A line without "=" yields
                                ' "" and is skipped.
                                sLine = sLine.Substring(Math.Min((sLine & "=").IndexOf("=") + 1, sLine.Length))
                                ' Text from a CRLF onward is dropped. The next step removes a "//"
                                ' comment and trims, so "SimObjectPaths.1=SimObjects\Airplanes //
                                ' x" yields "SimObjects\Airplanes".
                                sLine = sLine.Substring(0, (sLine & vbCrLf).IndexOf(vbCrLf))
                                sLine = sLine.Substring(0, (sLine & "//").IndexOf("//")).Trim
                                If sLine <> "" Then
                                    ' A relative entry is resolved against the selected
                                    ' simulator's root. Under FSX, "SimObjects\Airplanes" becomes
                                    ' sPath_FSX & "\SimObjects\Airplanes".
                                    If Not Path.IsPathRooted(sLine) Then
                                        If rbFSX.Checked Then
                                            sLine = sPath_FSX & "\" & sLine
                                        ElseIf rbPv1.Checked Then
                                            sLine = sPath_Pv1 & "\" & sLine
                                        ElseIf rbPv2.Checked Then
                                            sLine = sPath_Pv2 & "\" & sLine
                                        End If
                                    End If
                                    listACTopFolders.Add(sLine)
                                End If
                            End If
                        Next
                        Exit For
                    End If

                Next

                GetAircraftTopFolders = If(listACTopFolders.Count > 0, 1, 0)

            End If

        End If

    End Function

#End Region

End Class
