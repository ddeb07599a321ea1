' Shows one image file, named on the command line, in a window that either scales the picture to
' fit the client area or shows it at full size with the window sized around it. Main_Load reads
' the argument and the image, then restores the interpolation mode and window bounds from a
' key=value settings file in the user's application-data folder; Main_Closing writes them back.
' bResize stays False until loading finishes, so Resize events raised while the window is being
' positioned do not draw. After that, Display_Image is the single drawing entry point, and it
' routes to ThumbnailInFrame or Original_Size by bAutoFit. The menu handlers change the mode or
' the fit flag and redraw.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class Main

  ''' <summary>
  ''' Gate for every drawing path; set only at the end of Main_Load, because assigning Me.Left,
  ''' Me.Width and so on there raises Resize before the image and settings are ready.
  ''' </summary>
  Private bResize As Boolean = False
  ''' <summary>
  ''' Settings read from the config file, keyed by name; entries with keys this form never reads are
  ''' kept and written back on close.
  ''' </summary>
  Private hshAppSettings As New Hashtable
  ''' <summary>
  ''' Kept as Int32 so it can go into the text settings file and back; it is cast to
  ''' Drawing2D.InterpolationMode only when drawing.
  ''' </summary>
  Private nInterpolationMode As Int32
  Private sConfigFile As String
  Private sImageFile As String
  ''' <summary>
  ''' True draws a scaled copy fitted to the client area; False shows the file at its own pixel
  ''' size.
  ''' </summary>
  Private bAutoFit As Boolean
  ''' <summary>
  ''' Last fitted preview size, worked out in ThumbnailInFrame and used as the size of the scaled
  ''' bitmap.
  ''' </summary>
  Private nThumbWidth, nThumbHeight, nBMWidth, nBMHeight As Int32

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The settings file sits in the per-user roaming application-data folder, so each Windows
        ' user keeps their own window position and mode.
        sConfigFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\DisplayImage.cfg"
        Dim Args() As String = Environment.GetCommandLineArgs

        ' Args(0) is the program's own path, so an upper bound above 0 means at least one real
        ' argument. Only Args(1) is read.
        If Args.GetUpperBound(0) > 0 Then
            ' The argument packs file name and fit flag with a tilde, e.g. "C:\pics\a.jpg~True"
            ' gives "C:\pics\a.jpg" and "True", which Convert.ToBoolean reads as True.
            Dim ParseArgs() As String = ParseLine(Args(1))
            sImageFile = ParseArgs(0)
            bAutoFit = Convert.ToBoolean(ParseArgs(1))

            If File.Exists(sImageFile) Then
                Try
                    picOriginal.Image = Drawing.Image.FromFile(sImageFile)
                Catch ex As Exception
                    System.Windows.Forms.MessageBox.Show(Err.Description, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End
                End Try
            Else
                System.Windows.Forms.MessageBox.Show("""" & sImageFile & """" & " not exist!", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End
            End If
            ' The copy is only used to read the pixel dimensions for the title.
            Dim bmImage As New Bitmap(picOriginal.Image)
            Dim nWidth As Int32 = bmImage.Width
            Dim nHeight As Int32 = bmImage.Height
            Dim nLastBackSlash As Int32 = sImageFile.LastIndexOf("\")

            ' Everything after the last backslash plus the size, e.g. "C:\pics\a.jpg" at 800x400
            ' gives "a.jpg (800 x 400)"; with no backslash LastIndexOf is -1 and Substring(0)
            ' keeps the whole name.
            Me.Text = sImageFile.Substring(nLastBackSlash + 1) & " (" & nWidth.ToString & " x " & nHeight.ToString & ")"

            If File.Exists(sConfigFile) Then
                Dim iostr As StreamReader = New StreamReader(sConfigFile)
                Try
                    Dim sLine As String = iostr.ReadLine()
                    Do While Not sLine Is Nothing
                        Dim nPos As Int32 = sLine.IndexOf("=")
                        ' Splits at the first "=", so values may contain "="; lines with no "=" or
                        ' starting with "=" are skipped, and a repeated key keeps its last value.
                        If nPos > 0 Then hshAppSettings(sLine.Substring(0, nPos)) = sLine.Substring(nPos + 1)
                        sLine = iostr.ReadLine()
                    Loop
                Catch eLoad As Exception
                    MessageBox.Show(eLoad.Message, "ERROR LOADING SETTINGS", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    iostr.Close()
                End Try
            End If

            ' A missing key gives Nothing, which converts to 0, i.e. InterpolationMode.Default, so
            ' MenuItem7 is checked on a first run.
            nInterpolationMode = CType(hshAppSettings("DisplayImage_InterpolationMode"), Int32)

            Select Case nInterpolationMode
                Case Drawing2D.InterpolationMode.Bicubic
                    MenuItem5.Checked = True
                Case Drawing2D.InterpolationMode.Bilinear
                    MenuItem6.Checked = True
                Case Drawing2D.InterpolationMode.Default
                    MenuItem7.Checked = True
                Case Drawing2D.InterpolationMode.High
                    MenuItem8.Checked = True
                Case Drawing2D.InterpolationMode.HighQualityBicubic
                    MenuItem9.Checked = True
                Case Drawing2D.InterpolationMode.HighQualityBilinear
                    MenuItem10.Checked = True
                Case Drawing2D.InterpolationMode.Low
                    MenuItem12.Checked = True
                Case Drawing2D.InterpolationMode.NearestNeighbor
                    MenuItem13.Checked = True
            End Select
            Dim sLeft As String = CType(hshAppSettings("DisplayImage_WindowsLeft"), String)
            Dim [sTop] As String = CType(hshAppSettings("DisplayImage_WindowsTop"), String)
            Dim sWidth As String = CType(hshAppSettings("DisplayImage_WindowsWidth"), String)
            Dim sHeight As String = CType(hshAppSettings("DisplayImage_WindowsHeight"), String)
            ' A missing key leaves the String as Nothing, which VB treats as equal to "", so the
            ' defaults 0, 0, 500 and 500 are used.
            If sLeft = "" Then Me.Left = 0 Else Me.Left = Convert.ToInt16(sLeft)
            If [sTop] = "" Then Me.Top = 0 Else Me.Top = Convert.ToInt16([sTop])
            If sWidth = "" Then Me.Width = 500 Else Me.Width = Convert.ToInt16(sWidth)
            If sHeight = "" Then Me.Height = 500 Else Me.Height = Convert.ToInt16(sHeight)

        Else
            ' With no argument there is nothing to show, so the program ends before any drawing or
            ' settings save.
            System.Windows.Forms.MessageBox.Show("Missing arguments [FILENAME AUTOFIT WIDTH HEIGHT]", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End If
        ' Drawing is enabled only now, after the image, mode and bounds are all in place, and the
        ' first frame is drawn directly.
        bResize = True
        Display_Image()
  End Sub

  Private Sub Main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Save Settings

        hshAppSettings("DisplayImage_WindowsLeft") = Me.Left
        hshAppSettings("DisplayImage_WindowsTop") = Me.Top
        hshAppSettings("DisplayImage_WindowsWidth") = Me.Width
        hshAppSettings("DisplayImage_WindowsHeight") = Me.Height
        hshAppSettings("DisplayImage_InterpolationMode") = nInterpolationMode
        ' False overwrites the file rather than appending, so it always holds one line per table
        ' entry, in the table's own enumeration order.
        Dim iostr As New StreamWriter(sConfigFile, False)
        Try
            For Each oEntry As DictionaryEntry In hshAppSettings
                iostr.WriteLine(CStr(oEntry.Key) & "=" & CStr(oEntry.Value))
            Next
        Catch eSave As Exception
            MessageBox.Show(eSave.Message, "ERROR SAVE SETTINGS", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            iostr.Close()
        End Try
    End Sub

    Private Sub Display_Image()
        ' Holds off menu or resize calls until Main_Load has finished.
        If Not bResize Then Return
        If bAutoFit Then
            ThumbnailInFrame(sImageFile, picOriginal, picPreview)
        Else
            Original_Size()
        End If

    End Sub

    Private Sub Main_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Not bResize Then Return
        ' The preview is first stretched to the form; in fit mode ThumbnailInFrame then replaces
        ' this with the fitted size and position.
        picPreview.Width = Me.Width
        picPreview.Height = Me.Height
        Display_Image()
    End Sub

  ''' <summary>
  ''' picPreview is sized and placed directly while the scaled bitmap goes to picDest; every call
  ''' shown passes picPreview as picDest. The source is always picSource's loaded image, not a fresh
  ''' read of the file.
  ''' </summary>
  Public Sub ThumbnailInFrame(ByVal sFN As String, ByVal picSource As PictureBox, ByVal picDest As PictureBox)
        If Not bResize Then Return
    Dim bm As Bitmap
    Dim BmSource As New Bitmap(picSource.Image)
    ' Width-to-height ratios of image and client area decide which side limits the fit.
    Dim fScale As Single = BmSource.Width / BmSource.Height
    Dim fRatio1 As Single = ClientSize.Width / ClientSize.Height

    ' Client wider than the image: fill the height and centre horizontally. E.g. image 400x800
    ' (0.5) in 600x600 (1.0) gives 300x600 at left 150. Otherwise fill the width: image 800x400
    ' (2.0) gives 600x300 at top 150. Single results are rounded when stored into the Integer size
    ' properties.
    If fRatio1 > fScale Then
      picPreview.Height = ClientSize.Height
      picPreview.Width = picPreview.Height * fScale
      nThumbWidth = picPreview.Width : nThumbHeight = picPreview.Height
      picPreview.Top = 0
      picPreview.Left = 0.5 * (ClientSize.Width - picPreview.Width)
    Else
      picPreview.Width = ClientSize.Width
      picPreview.Height = picPreview.Width / fScale
      nThumbWidth = picPreview.Width : nThumbHeight = picPreview.Height
      picPreview.Left = 0
      picPreview.Top = 0.5 * (ClientSize.Height - picPreview.Height)
    End If

    ' A minimised or very small window leaves no room to draw in; the Resize that enlarges it
    ' draws again.
    If nThumbWidth = 0 Or nThumbHeight = 0 Then BmSource.Dispose() : Return
    ' This bitmap becomes picDest's image and is disposed when the next draw replaces it.
    bm = New Bitmap(nThumbWidth, nThumbHeight)
    Dim gm As Graphics = Graphics.FromImage(bm)

    ' The user's chosen mode governs how DrawImage resamples the source down or up to the fitted
    ' size.
    gm.InterpolationMode = CType(nInterpolationMode, Drawing.Drawing2D.InterpolationMode)
    gm.DrawImage(BmSource, 0, 0, nThumbWidth, nThumbHeight)
    ' The picture shown before is let go, as are the copy and the Graphics drawn with.
    If Not picDest.Image Is Nothing Then picDest.Image.Dispose()
    picDest.Image = bm
    gm.Dispose()
    BmSource.Dispose()

    bm = Nothing
    gm = Nothing
  End Sub

  Private Shared Function ParseLine(ByVal oneLine As String) As String()
    ' A tilde is not a regex metacharacter, so this splits on each literal "~".
    Return Regex.Split(oneLine, "~")
  End Function

  Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
    ' Turning fit on redraws immediately at the current window size.
    bAutoFit = True
    Display_Image()
  End Sub

  Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Reloads the file at full size and sizes the form 100 pixels larger than the image in each
  ''' direction, then centres the preview in the client area. The interpolation mode has no effect
  ''' here because nothing is rescaled. Assigning Me.Width and Me.Height can raise Resize, which
  ''' calls back into Display_Image and so into this method while bAutoFit is False.
  ''' </summary>
  Private Sub Original_Size()
    If Not picPreview.Image Is Nothing Then picPreview.Image.Dispose()
    picPreview.Image = Drawing.Image.FromFile(sImageFile)
    Dim bmTemp As New Bitmap(picPreview.Image)
    Me.Width = bmTemp.Width + 100
    Me.Height = bmTemp.Height + 100
    picPreview.Width = bmTemp.Width
    picPreview.Height = bmTemp.Height
    picPreview.Left = 0.5 * (ClientSize.Width - picPreview.Width)
    picPreview.Top = 0.5 * (ClientSize.Height - picPreview.Height)
    bmTemp.Dispose()
  End Sub

  ''' <summary>
  ''' Makes the interpolation items behave like radio buttons: the item whose number matches nIdx is
  ''' checked and the other seven are cleared. Values other than 5 to 10, 12 and 13 change nothing.
  ''' </summary>
  Private Sub CheckUnCheckMenus(ByVal nIdx As Byte)
    If nIdx = 5 Then
      MenuItem5.Checked = True
      MenuItem6.Checked = Not MenuItem5.Checked
      MenuItem7.Checked = Not MenuItem5.Checked
      MenuItem8.Checked = Not MenuItem5.Checked
      MenuItem9.Checked = Not MenuItem5.Checked
      MenuItem10.Checked = Not MenuItem5.Checked
      MenuItem12.Checked = Not MenuItem5.Checked
      MenuItem13.Checked = Not MenuItem5.Checked
    End If
    If nIdx = 6 Then
      MenuItem6.Checked = True
      MenuItem5.Checked = Not MenuItem6.Checked
      MenuItem7.Checked = Not MenuItem6.Checked
      MenuItem8.Checked = Not MenuItem6.Checked
      MenuItem9.Checked = Not MenuItem6.Checked
      MenuItem10.Checked = Not MenuItem6.Checked
      MenuItem12.Checked = Not MenuItem6.Checked
      MenuItem13.Checked = Not MenuItem6.Checked
    End If
    If nIdx = 7 Then
      MenuItem7.Checked = True
      MenuItem5.Checked = Not MenuItem7.Checked
      MenuItem6.Checked = Not MenuItem7.Checked
      MenuItem8.Checked = Not MenuItem7.Checked
      MenuItem9.Checked = Not MenuItem7.Checked
      MenuItem10.Checked = Not MenuItem7.Checked
      MenuItem12.Checked = Not MenuItem7.Checked
      MenuItem13.Checked = Not MenuItem7.Checked
    End If
    If nIdx = 8 Then
      MenuItem8.Checked = True
      MenuItem5.Checked = Not MenuItem8.Checked
      MenuItem6.Checked = Not MenuItem8.Checked
      MenuItem7.Checked = Not MenuItem8.Checked
      MenuItem9.Checked = Not MenuItem8.Checked
      MenuItem10.Checked = Not MenuItem8.Checked
      MenuItem12.Checked = Not MenuItem8.Checked
      MenuItem13.Checked = Not MenuItem8.Checked
    End If
    If nIdx = 9 Then
      MenuItem9.Checked = True
      MenuItem5.Checked = Not MenuItem9.Checked
      MenuItem6.Checked = Not MenuItem9.Checked
      MenuItem7.Checked = Not MenuItem9.Checked
      MenuItem8.Checked = Not MenuItem9.Checked
      MenuItem10.Checked = Not MenuItem9.Checked
      MenuItem12.Checked = Not MenuItem9.Checked
      MenuItem13.Checked = Not MenuItem9.Checked
    End If
    If nIdx = 10 Then
      MenuItem10.Checked = True
      MenuItem5.Checked = Not MenuItem10.Checked
      MenuItem6.Checked = Not MenuItem10.Checked
      MenuItem7.Checked = Not MenuItem10.Checked
      MenuItem8.Checked = Not MenuItem10.Checked
      MenuItem9.Checked = Not MenuItem10.Checked
      MenuItem12.Checked = Not MenuItem10.Checked
      MenuItem13.Checked = Not MenuItem10.Checked
    End If
    If nIdx = 12 Then
      MenuItem12.Checked = True
      MenuItem5.Checked = Not MenuItem12.Checked
      MenuItem6.Checked = Not MenuItem12.Checked
      MenuItem7.Checked = Not MenuItem12.Checked
      MenuItem8.Checked = Not MenuItem12.Checked
      MenuItem9.Checked = Not MenuItem12.Checked
      MenuItem10.Checked = Not MenuItem12.Checked
      MenuItem13.Checked = Not MenuItem12.Checked
    End If
    If nIdx = 13 Then
      MenuItem13.Checked = True
      MenuItem5.Checked = Not MenuItem13.Checked
      MenuItem6.Checked = Not MenuItem13.Checked
      MenuItem7.Checked = Not MenuItem13.Checked
      MenuItem8.Checked = Not MenuItem13.Checked
      MenuItem9.Checked = Not MenuItem13.Checked
      MenuItem10.Checked = Not MenuItem13.Checked
      MenuItem12.Checked = Not MenuItem13.Checked
    End If
  End Sub

  Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
    ' Each interpolation handler stores the mode, redraws with it in fit mode, then moves the
    ' check mark; the stored value is what Main_Closing saves.
    nInterpolationMode = Drawing2D.InterpolationMode.Bicubic
    Display_Image()
    CheckUnCheckMenus(5)
  End Sub

  Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
    nInterpolationMode = Drawing2D.InterpolationMode.Bilinear
    Display_Image()
    CheckUnCheckMenus(6)
  End Sub

  Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
    nInterpolationMode = Drawing2D.InterpolationMode.Default
    Display_Image()
    CheckUnCheckMenus(7)
  End Sub

  Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
    nInterpolationMode = Drawing2D.InterpolationMode.High
    Display_Image()
    CheckUnCheckMenus(8)
  End Sub

  Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
    nInterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
    Display_Image()
    CheckUnCheckMenus(9)
  End Sub

  Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
    nInterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
    Display_Image()
    CheckUnCheckMenus(10)
  End Sub

  Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
    nInterpolationMode = Drawing2D.InterpolationMode.Low
    Display_Image()
    CheckUnCheckMenus(12)
  End Sub

  Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
    nInterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
    Display_Image()
    CheckUnCheckMenus(13)
  End Sub

  Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
    ' Clearing the flag first makes later Resize and menu redraws also stay at original size.
    bAutoFit = False
    Original_Size()
  End Sub
End Class
