Option Explicit On

''' <summary>Shows the SQL that the data grid runs, in txtSQL.</summary>
Public Class frmSQL
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtSQL As New TextBox

    Public Sub New()
        MyBase.New()
        Text = "SQL"
        ClientSize = New Size(600, 200)
        StartPosition = FormStartPosition.CenterParent
        ' Read-only and docked to fill the form, so the SQL can be selected and copied but not
        ' edited, and it scrolls vertically when longer than the box.
        txtSQL.Multiline = True
        txtSQL.ReadOnly = True
        txtSQL.ScrollBars = ScrollBars.Vertical
        txtSQL.Dock = DockStyle.Fill
        Controls.Add(txtSQL)
    End Sub

End Class
