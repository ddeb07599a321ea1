' Shows one image file in a resizable window, either scaled to fit the client area or at its
' natural size. Load restores the window bounds from the shared hshAppSettings table, sets bResize
' and calls Display_Image, which picks the fitted or original-size view by the AUTO_FIT flag.
' IMAGE_FILE and AUTO_FIT have no getters and are read only in the drawing methods, so they need
' to be set before the form loads. Closing writes the current bounds back under the same keys, and
' each Resize redraws the picture.
Imports System.IO
Public Class frmPicture
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Gates Display_Image, ThumbnailInFrame and the Resize handler; it stays False until Load has
    ''' applied the saved bounds, so the Resize events raised by those assignments draw nothing.
    ''' </summary>
    Public bResize As Boolean
    Dim nThumbWidth As Integer
    Dim nThumbHeight As Integer
    Dim nBMWidth As Integer
    Dim nBMHeight As Integer
    Private sImageFile As String
    Private bAutoFit As Boolean

    Private Sub frmPicture_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim sWinLeft As String
        Dim sWinTop As String
        Dim sWinWidth As String
        Dim sWinHeight As String
        sWinLeft = hshAppSettings.Item("DisplayImage_WindowsLeft")
        sWinTop = hshAppSettings.Item("DisplayImage_WindowsTop")
        sWinWidth = hshAppSettings.Item("DisplayImage_WindowsWidth")
        sWinHeight = hshAppSettings.Item("DisplayImage_WindowsHeight")
        ' An empty setting means none was saved, giving the top-left corner and 500 by 500.
        ' Convert.ToInt16 throws on non-numeric text or on values outside -32768 to 32767.
        If sWinLeft = "" Then
            Me.Left = 0
        Else
            Me.Left = Convert.ToInt16(sWinLeft)
        End If
        If sWinTop = "" Then
            Me.Top = 0
        Else
            Me.Top = Convert.ToInt16(sWinTop)
        End If
        If sWinWidth = "" Then
            Me.Width = 500
        Else
            Me.Width = Convert.ToInt16(sWinWidth)
        End If
        If sWinHeight = "" Then
            Me.Height = 500
        Else
            Me.Height = Convert.ToInt16(sWinHeight)
        End If
        bResize = True
        Me.Display_Image()
    End Sub

    Public Sub Display_Image()
        If bResize = False Then
            Exit Sub
        End If

        If bAutoFit = True Then
            Me.ThumbnailInFrame(sImageFile, picOriginal, picPreview)
        Else
            Call Original_Size()
        End If
    End Sub

    ''SUB: Original_Size()
    'Show image in original size
    ''#######################
    Private Sub Original_Size()
        Dim bm1 As Bitmap
        ' As in the fitted view, a file that is gone or not a picture closes only this window.
        Try
            If Not picPreview.Image Is Nothing Then picPreview.Image.Dispose()
            picPreview.Image = Image.FromFile(sImageFile)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End Try
        ' The copy is used only to read the pixel size; the window is made 100 pixels larger each
        ' way, e.g. an 800 x 600 image gives a 900 x 700 form, and the box is then centred in the
        ' client area.
        bm1 = New Bitmap(picPreview.Image)
        Me.Width = bm1.Width + 100
        Me.Height = bm1.Height + 100
        picPreview.Width = bm1.Width
        picPreview.Height = bm1.Height
        ' The Single result is converted to the Integer property, e.g. client width 884 and
        ' picture 800 give a left of 42.
        picPreview.Left = 0.5 * (ClientSize.Width - picPreview.Width)
        picPreview.Top = 0.5 * (ClientSize.Height - picPreview.Height)
        bm1.Dispose()
    End Sub
    ''SUB: ThumbnailInFrame()
    ''#######################
    Public Sub ThumbnailInFrame(ByVal sFN As String, _
             ByVal picSource As PictureBox, ByVal picDest As PictureBox)
        ' Description: Given a file name, create a
        '              thumbnail that fills up the picDest.
        ' Algorithm:
        '              1. Decide whether the Bitmap
        '                 is vertical or horizontal
        '              2. Fill a pic Dest with the thumbnail
        ' ===============================================

        If bResize = False Then
            Exit Sub
        End If

        Dim bm As Bitmap
        Dim bm1 As Bitmap
        Dim fRatioBM As Single
        Dim fRatioFR As Single
        Dim g As Graphics
        Dim nPos As Integer

        '---work arround Picturebox memory bug.
        If File.Exists(sImageFile) = True Then
            Try
                If Not picOriginal.Image Is Nothing Then picOriginal.Image.Dispose()
                picOriginal.Image = System.Drawing.Image.FromFile(sImageFile)
            Catch ex As Exception
                ' Only this window closes, not the whole application.
                MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
                Exit Sub
            End Try
        Else
            MessageBox.Show("""" & sImageFile & """ not exist!", "WARNING (frmPicture_Load)", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Close()
            Exit Sub
        End If

        bm1 = New Bitmap(picSource.Image)
        fRatioBM = bm1.Width / bm1.Height
        fRatioFR = Me.ClientSize.Width / Me.ClientSize.Height

        ' The title is the text after the last backslash plus the pixel size, e.g. a 1024 x 768
        ' file ending in "\a.jpg" gives "a.jpg (1024 x 768)"; with no backslash LastIndexOf
        ' returns -1 and the whole name is kept.
        nPos = sImageFile.LastIndexOf("\")
        Me.Text = sFN.Substring(nPos + 1) & " (" & bm1.Width.ToString & " x " & bm1.Height.ToString & ")"

        ' Comparing width-to-height ratios decides which side fills the frame. Example: client 600
        ' x 400 (1.5) and image 1000 x 500 (2.0) take the Else branch: width 600, height 300, top
        ' 50.
        If fRatioFR > fRatioBM Then
            picPreview.Height = Me.ClientSize.Height
            picPreview.Width = picPreview.Height * fRatioBM
            nThumbWidth = picPreview.Width
            nThumbHeight = picPreview.Height
            picPreview.Top = 0
            picPreview.Left = 0.5 * (Me.ClientSize.Width - picPreview.Width)
        Else
            picPreview.Width = Me.ClientSize.Width
            picPreview.Height = Me.ClientSize.Width / fRatioBM
            nThumbWidth = picPreview.Width
            nThumbHeight = picPreview.Height
            picPreview.Left = 0
            picPreview.Top = 0.5 * (Me.ClientSize.Height - picPreview.Height)
        End If

        ' The thumbnail is drawn at exactly the box size, so CenterImage shows it whole.
        ' A minimised or very small window leaves no room to draw in; the Resize that enlarges
        ' it draws again.
        If nThumbWidth = 0 Or nThumbHeight = 0 Then bm1.Dispose() : Exit Sub
        ' The source is scaled once into a new bitmap at the box size, and picDest keeps that
        ' bitmap.
        bm = New Bitmap(nThumbWidth, nThumbHeight)
        g = Graphics.FromImage(bm)
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
        g.DrawImage(bm1, 0, 0, nThumbWidth, nThumbHeight)
        ' The picture shown before, also the one the grid loads on each hover, is let go.
        If Not picDest.Image Is Nothing Then picDest.Image.Dispose()
        picDest.Image = bm
        g.Dispose()
        bm1.Dispose()
        bm = Nothing
        g = Nothing
    End Sub

    WriteOnly Property IMAGE_FILE() As String
        Set(ByVal Value As String)
            sImageFile = Value
        End Set
    End Property

    WriteOnly Property AUTO_FIT() As Boolean
        Set(ByVal Value As Boolean)
            bAutoFit = Value
        End Set
    End Property

    Private Sub frmPicture_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Stored as numbers into the keys Load reads back, so the next window opens with the same
        ' bounds.
        hshAppSettings.Item("DisplayImage_WindowsLeft") = Me.Left
        hshAppSettings.Item("DisplayImage_WindowsTop") = Me.Top
        hshAppSettings.Item("DisplayImage_WindowsWidth") = Me.Width
        hshAppSettings.Item("DisplayImage_WindowsHeight") = Me.Height
    End Sub

    Private Sub frmPicture_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If bResize = False Then
            Exit Sub
        End If
        ' In fitted mode ThumbnailInFrame overwrites these sizes from the client area; in
        ' original-size mode Original_Size sets them from the picture.
        picPreview.Width = Me.Width
        picPreview.Height = Me.Height
        Me.Display_Image()
    End Sub


    Private Sub mnuFitWindow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFitWindow.Click
        ' The flag persists, so later resizes keep fitting the picture to the window.
        bAutoFit = True
        Me.Display_Image()
    End Sub

    Private Sub mnuOriginalSize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOriginalSize.Click
        ' Calls Original_Size directly, skipping the bResize check in Display_Image.
        bAutoFit = False
        Call Original_Size()
    End Sub

End Class
