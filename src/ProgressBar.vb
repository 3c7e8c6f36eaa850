''' <summary>
''' The progress window of an install, used through its default instance (My.Forms.ProgressBar). The
''' install runs on the UI thread, so each call repaints the window itself.
''' </summary>
Public Class ProgressBar
    Inherits System.Windows.Forms.Form

    Private lblTitle As New Label
    Private lblStep As New Label
    Private pbProgress As New System.Windows.Forms.ProgressBar

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False
        ControlBox = False
        ClientSize = New Size(400, 90)
        lblTitle.SetBounds(10, 8, 380, 20)
        lblStep.SetBounds(10, 32, 380, 20)
        pbProgress.SetBounds(10, 58, 380, 22)
        Controls.AddRange(New Control() {lblTitle, lblStep, pbProgress})
    End Sub

    Public Sub NewProgressBar(ByVal nMax As Integer, ByVal sTitle As String, ByVal style As ProgressBarStyle)
        Text = sTitle
        lblTitle.Text = sTitle
        lblStep.Text = ""
        pbProgress.Style = style
        pbProgress.Value = 0
        pbProgress.Maximum = nMax
        TopMost = True
        Show()
        Refresh()
    End Sub

    ''' <summary>
    ''' A figure of -1 is left as it is; the step text is always set.
    ''' </summary>
    Public Sub UpdateProgressBar(ByVal nValue As Integer, ByVal nMax As Integer, ByVal sText As String)
        If nMax <> -1 Then pbProgress.Maximum = nMax
        If nValue <> -1 Then pbProgress.Value = Math.Min(nValue, pbProgress.Maximum)
        lblStep.Text = sText
        Refresh()
    End Sub

    Public Sub IncProgressBar(ByVal n As Integer)
        pbProgress.Value = Math.Min(pbProgress.Value + n, pbProgress.Maximum)
        Refresh()
    End Sub

    Public Sub CloseProgressBar()
        Close()
    End Sub

End Class
