Imports System.Reflection
Imports FS_Installer

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh copy of the stand-in archive (stubs/archive) made current, the stand-in simulators
''' (stubs/make_sim.sh) and the installer form shown on them, with its MsgBox prompts answered in
''' order and their texts recorded.
''' </summary>
Public Class Harness
    Implements IDisposable

    Public Shared ReadOnly Repo As String = FindRepo()
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "fsi_" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Archive As String = Path.Combine(Root, "archive")
    Public ReadOnly Sim As String = Path.Combine(Root, "sim")
    ''' <summary>The FSX profile folder, with scenery.cfg and FSX.cfg.</summary>
    Public ReadOnly FsxProfile As String = Path.Combine(Sim, "AppData", "Roaming", "Microsoft", "FSX")
    Public ReadOnly Prompts As New List(Of String)
    Public ReadOnly Answers As New Queue(Of DialogResult)
    Public Form As FS_Installer.FS_Installer
    Private WithEvents tmrAnswer As New Timer With {.Interval = 50}

    Public Sub New(Optional bCopyArchive As Boolean = True)
        Directory.CreateDirectory(Sim)
        If bCopyArchive Then
            My.Computer.FileSystem.CopyDirectory(Path.Combine(Repo, "stubs", "archive"), Archive)
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "KillMipmaps.exe"), Path.Combine(Archive, "KillMipmaps.exe"))
        Else
            Directory.CreateDirectory(Archive)
        End If
        Run("bash", """" & Path.Combine(Repo, "stubs", "make_sim.sh") & """ """ & Sim & """")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Sim & "\AppData\Roaming\")
        Directory.SetCurrentDirectory(Archive)
        tmrAnswer.Start()
    End Sub

    ''' <summary>Shows the installer on the archive and waits for its start-up layout.</summary>
    Public Function Open() As FS_Installer.FS_Installer
        Form = New FS_Installer.FS_Installer()
        Form.Show()
        Do While CBool(Field("bStartup"))
            Application.DoEvents()
        Loop
        Return Form
    End Function

    ''' <summary>Shows the installer, picks FSX (found through the registry) and chooses New.</summary>
    Public Function OpenNewFsx() As FS_Installer.FS_Installer
        Open()
        Form.rbFSX.PerformClick()
        Form.rbNew.PerformClick()
        Return Form
    End Function

    ''' <summary>Queues the answers for the next prompts; a prompt with none left gets OK.</summary>
    Public Sub Answer(ParamArray results As DialogResult())
        For Each r In results
            Answers.Enqueue(r)
        Next
    End Sub

    Private Sub tmrAnswer_Tick(sender As Object, e As EventArgs) Handles tmrAnswer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                Prompts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            End If
        Next
    End Sub

    Public Function Field(sName As String) As Object
        Return GetType(FS_Installer.FS_Installer).GetField(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)
    End Function

    Public Function Invoke(sName As String, ParamArray args As Object()) As Object
        Return GetType(FS_Installer.FS_Installer).GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, args)
    End Function

    ''' <summary>Types into a box and leaves it, as a user tabbing out does.</summary>
    Public Shared Sub TypeAndLeave(tb As TextBox, sText As String)
        tb.Text = sText
        GetType(Control).GetMethod("OnLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tb, {EventArgs.Empty})
    End Sub

    ''' <summary>Clicks a check box, as a user does: it toggles and raises Click.</summary>
    Public Shared Sub Click(chk As CheckBox)
        GetType(CheckBox).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(chk, {EventArgs.Empty})
    End Sub

    ''' <summary>Prompts that contain the text.</summary>
    Public Function PromptsWith(sText As String) As List(Of String)
        Return Prompts.Where(Function(p) p.Contains(sText)).ToList()
    End Function

    Public Shared Function Run(sFile As String, sArgs As String) As String
        Dim p = Process.Start(New ProcessStartInfo(sFile, sArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim sOut = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return sOut
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        tmrAnswer.Dispose()
        If Form IsNot Nothing Then Form.Dispose()
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(Root, True)
    End Sub

    Private Shared Function FindRepo() As String
        Dim sDir = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(sDir, "stubs", "archive"))
            sDir = Path.GetDirectoryName(sDir.TrimEnd("/"c))
        Loop
        Return sDir
    End Function
End Class
