Option Explicit On

''' <summary>Asks for an Access database password: OK sets sEnteredPWD, Cancel sets bCancelflag.</summary>
Public Class frmEnterPassword
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a small password prompt in code. It returns its outcome through sEnteredPWD and
    ''' bCancelflag rather than a DialogResult, so the caller reads those after the form closes.
    ''' </summary>
    Friend WithEvents txtPassword As New TextBox
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        MyBase.New()
        Text = "ENTER DATABASE PASSWORD"
        ClientSize = New Size(280, 75)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        txtPassword.SetBounds(12, 12, 256, 20)
        txtPassword.PasswordChar = "*"c
        btnOK.SetBounds(112, 42, 75, 23)
        btnOK.Text = "OK"
        btnCancel.SetBounds(193, 42, 75, 23)
        btnCancel.Text = "Cancel"
        ' Enter runs btnOK_Click and Escape runs btnCancel_Click, so keyboard use goes through the
        ' same handlers.
        AcceptButton = btnOK
        CancelButton = btnCancel
        Controls.AddRange(New Control() {txtPassword, btnOK, btnCancel})
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        sEnteredPWD = txtPassword.Text
        ' Cleared on OK, so a Cancel from an earlier prompt does not stick.
        bCancelflag = False
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel leaves sEnteredPWD untouched, so it may still hold an earlier value.
        bCancelflag = True
        Close()
    End Sub

End Class
