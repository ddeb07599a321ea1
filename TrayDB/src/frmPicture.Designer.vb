Option Strict Off
Option Explicit On
Partial Class frmPicture
#Region "Windows Form Designer generated code "
	Inherits System.Windows.Forms.Form
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents picPreview As System.Windows.Forms.PictureBox
	Friend WithEvents picOriginal As System.Windows.Forms.PictureBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFitWindow As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOriginalSize As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPicture))
        Me.picPreview = New System.Windows.Forms.PictureBox
        Me.picOriginal = New System.Windows.Forms.PictureBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuFitWindow = New System.Windows.Forms.MenuItem
        Me.mnuOriginalSize = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'picPreview
        '
        Me.picPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picPreview.Location = New System.Drawing.Point(24, 40)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(104, 64)
        Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picPreview.TabIndex = 3
        Me.picPreview.TabStop = False
        '
        'picOriginal
        '
        Me.picOriginal.Location = New System.Drawing.Point(224, 120)
        Me.picOriginal.Name = "picOriginal"
        Me.picOriginal.TabIndex = 2
        Me.picOriginal.TabStop = False
        Me.picOriginal.Visible = False
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFitWindow, Me.mnuOriginalSize})
        '
        'mnuFitWindow
        '
        Me.mnuFitWindow.Index = 0
        Me.mnuFitWindow.Text = "&Fit Window"
        '
        'mnuOriginalSize
        '
        Me.mnuOriginalSize.Index = 1
        Me.mnuOriginalSize.Text = "&Original Size"
        '
        'frmPicture
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(368, 237)
        Me.Controls.Add(Me.picPreview)
        Me.Controls.Add(Me.picOriginal)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "frmPicture"
        Me.Text = "frmPicture"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
