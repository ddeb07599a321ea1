Option Explicit On

''' <summary>The About box: the caller sets what it shows, then calls ShowDialog.</summary>
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a fixed-size About dialog entirely in code. The constructor only lays out the logo,
    ''' one text label and an OK button. The public fields are read once, in Load, so they must be
    ''' set before the form loads, and later changes are not shown.
    ''' </summary>
    Friend WithEvents picLogo As New PictureBox
    Friend WithEvents lblInfo As New Label
    Friend WithEvents btnOK As New Button

    Public TitleBarText As String
    Public ApplicationInfo As String
    Public VersionInfo As String
    Public ProductDescription As String
    Public CopyrightInfo As String
    Public RegistrationID As String
    Public ProductLogo As Image
    Public ProductIcon As Icon

    Public Sub New()
        MyBase.New()
        ClientSize = New Size(420, 200)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        picLogo.SetBounds(12, 12, 96, 96)
        picLogo.SizeMode = PictureBoxSizeMode.Zoom
        lblInfo.SetBounds(120, 12, 288, 140)
        btnOK.SetBounds(333, 165, 75, 23)
        btnOK.Text = "OK"
        ' Clicking OK closes the modal dialog with DialogResult.OK, and AcceptButton makes Enter
        ' do the same.
        btnOK.DialogResult = DialogResult.OK
        AcceptButton = btnOK
        Controls.AddRange(New Control() {picLogo, lblInfo, btnOK})
    End Sub

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = TitleBarText
        ' Without a ProductIcon the form keeps its default icon.
        If ProductIcon IsNot Nothing Then Icon = ProductIcon
        picLogo.Image = ProductLogo
        lblInfo.Text = ApplicationInfo & vbCrLf & VersionInfo & vbCrLf & vbCrLf & ProductDescription & vbCrLf & vbCrLf & CopyrightInfo & vbCrLf & vbCrLf & RegistrationID
    End Sub

End Class
