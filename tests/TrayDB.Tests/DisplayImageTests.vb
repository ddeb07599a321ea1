''' <summary>
''' Starts the DisplayImage viewer under mono on a generated 200 x 100 red PNG, then checks the
''' viewer window through Child: the fitted and own-size layouts, redrawing after a resize, and its
''' menu commands. Picture makes a fresh config folder and writes the picture into it. Viewer passes
''' the file and the fit flag, joined by a tilde, as one quoted argument, and hands Child the same
''' folder. The menu test reuses that folder across every run, so the DisplayImage.cfg that one run
''' writes when it quits is what the next start reads back.
''' </summary>
Public Class DisplayImageTests

    Private Const RED As String = "srgb(255,0,0)"
    ''' <summary>
    ''' Each of these is passed to Child.Click as the first coordinate with MENU as the second; the
    ''' menu test clicks QUIT to end each run.
    ''' </summary>
    Private Const FIT As Integer = 35, ORIGINAL As Integer = 110, INTERPOLATION As Integer = 187, QUIT As Integer = 243, MENU As Integer = 10

    ''' <summary>A 200 x 100 red picture, and the config folder the viewer keeps DisplayImage.cfg in.</summary>
    Private Shared Function Picture(ByRef sConfigHome As String) As String
        ' Install.Fresh also points XDG_CONFIG_HOME at the new folder, so the picture and the
        ' viewer's DisplayImage.cfg end up side by side.
        sConfigHome = Install.Fresh()
        Dim sFile As String = Path.Combine(sConfigHome, "red.png")
        Using bm As New Drawing.Bitmap(200, 100)
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(bm)
                g.Clear(Drawing.Color.Red)
            End Using
            bm.Save(sFile, Drawing.Imaging.ImageFormat.Png)
        End Using
        Return sFile
    End Function

    Private Shared Function Viewer(ByVal sFile As String, ByVal bFit As Boolean, ByVal sConfigHome As String) As Child
        ' The whole "path~True" or "path~False" string is wrapped in quotes so that a path with
        ' spaces stays one argument; the config folder goes to Child rather than onto the command
        ' line.
        Return New Child("mono", Install.ProgramFolder & "DisplayImage.exe", """" & sFile & "~" & bFit.ToString & """", sConfigHome)
    End Function

    <Fact>
    Public Sub ShowsPictureFittedOrAtItsOwnSize()
        Dim sHome As String = Nothing
        Dim sFile As String = Picture(sHome)
        Using fitted As Child = Viewer(sFile, True, sHome)
            Dim w As String = Child.Window("red.png .200 x 100.")
            ' A fitted window is wider than 400 even though the picture is 200 wide, and the pixel
            ' 3 in from the left at mid-height is red, so the picture has been scaled to fill the
            ' width.
            Assert.True(Child.Size(w).Width > 400)
            Assert.Equal(RED, Child.Pixel(w, 3, Child.Size(w).Height \ 2))
            ' Shrunk to nothing and back, the window draws the picture again.
            Child.Resize(w, 1, 1)
            Child.Resize(w, 400, 300)
            ' Ended(1) returning False shows the viewer survived being shrunk to 1 x 1 before it
            ' was drawn again at 400 x 300.
            Assert.False(fitted.Ended(1))
            Assert.Equal(RED, Child.Pixel(w, 3, 150))
        End Using
        Using own As Child = Viewer(sFile, False, sHome)
            Dim w As String = Child.Window("red.png .200 x 100.")
            Dim sz As Drawing.Size = Child.Size(w)
            ' At its own size the window is just over 200 wide and the picture sits in the middle:
            ' the centre is red but the pixel 3 in from the left is not.
            Assert.True(sz.Width < 300 AndAlso sz.Width > 200)
            Assert.NotEqual(RED, Child.Pixel(w, 3, sz.Height \ 2))
            Assert.Equal(RED, Child.Pixel(w, sz.Width \ 2, sz.Height \ 2))
        End Using
    End Sub

    <Fact>
    Public Sub MenusRedrawAndSettingsComeBack()
        Dim sHome As String = Nothing
        Dim sFile As String = Picture(sHome)
        Dim sConfig As String = Path.Combine(sHome, "DisplayImage.cfg")
        ' Item nItem of the interpolation list must save nModes(nItem); for example the third
        ' item, nItem = 2, writes DisplayImage_InterpolationMode=0.
        Dim nModes() As Integer = {4, 3, 0, 2, 7, 6, 1, 5}
        For nItem As Integer = 0 To nModes.Length - 1
            Using own As Child = Viewer(sFile, False, sHome)
                Dim w As String = Child.Window("red.png .200 x 100.")
                Dim sz As Drawing.Size = Child.Size(w)
                Child.Click(w, FIT, MENU)
                Assert.Equal(RED, Child.Pixel(w, 3, sz.Height \ 2))
                Child.Click(w, ORIGINAL, MENU)
                Assert.NotEqual(RED, Child.Pixel(w, 3, sz.Height \ 2))
                Child.Click(w, INTERPOLATION, MENU)
                ' The list items sit 19 apart starting at y = 30, so item 3 is clicked at y = 87.
                Child.Click(w, INTERPOLATION - 20, 30 + 19 * nItem)
                Assert.Equal(RED, Child.Pixel(w, sz.Width \ 2, sz.Height \ 2))
                Child.Click(w, QUIT, MENU)
                Assert.True(own.Ended(10))
            End Using
            ' This is checked after the Using block, once the viewer has quit and written its
            ' config.
            Assert.Contains("DisplayImage_InterpolationMode=" & nModes(nItem), File.ReadAllLines(sConfig))
        Next
        ' Place, size and mode come back: a fitted start takes the saved size and keeps the mode.
        Using fitted As Child = Viewer(sFile, True, sHome)
            Dim w As String = Child.Window("red.png .200 x 100.")
            ' The window is started fitted, yet it takes the saved width below 300 instead of
            ' growing past 400.
            Assert.True(Child.Size(w).Width < 300)
            Child.Click(w, QUIT, MENU)
            Assert.True(fitted.Ended(10))
        End Using
        ' 5 is the mode of the last item chosen in the loop, and the fitted run must leave it
        ' unchanged.
        Assert.Contains("DisplayImage_InterpolationMode=5", File.ReadAllLines(sConfig))
        Assert.Contains("DisplayImage_WindowsWidth=300", File.ReadAllLines(sConfig))
    End Sub

End Class
