Imports System.Drawing

''' <summary>
''' Each test starts from Install.Fresh, drives frmMain and its grid windows in the test process,
''' and queues answers in Answers before the click that raises each box; box answers that name a
''' column count from 1, so "2" is GridColumnStyles(1), Name.
''' </summary>
Public Class GridTests

    ''' <summary>Opens a sample copy, selects every Customers field and saves it as the new query
    ''' "Grid", which starts its grid settings afresh.</summary>
    Private Shared Function Customers(ByVal boxes As Answers, ByVal sDir As String) As TrayDB.frmMain
        Dim frm As TrayDB.frmMain = DataTests.OpenAccess(boxes, DataTests.SampleFile(sDir))
        ' Index 1 of cboTables is the Customers table.
        frm.cboTables.SelectedIndex = 1
        frm.btnSelectAll.PerformClick()
        ' This is queued before Save As, so its name box gets Grid, and the query is then written
        ' to Grid.sql in sDir, which Saved reads.
        boxes.Add("Grid")
        frm.btnSaveAs.PerformClick()
        Return frm
    End Function

    ''' <summary>Runs Query. The first grid is driven by the first action, and each grid that an
    ''' option reopens by the next one. Returns how many grids opened.</summary>
    Private Shared Function Grids(ByVal frm As TrayDB.frmMain, ByVal boxes As Answers, ParamArray drives() As Action(Of TrayDB.frmDataGrid)) As Integer
        ' n counts every grid that opens, including any past the last action, so a caller can see
        ' whether an option reopened the grid one time more or fewer than expected.
        Dim n As Integer = 0
        DataTests.Query(frm, boxes, Sub(grid)
                                        If n < drives.Length Then drives(n)(grid)
                                        n += 1
                                    End Sub)
        Return n
    End Function

    ''' <summary>A left click on a cell of the grid.</summary>
    Private Shared Sub ClickCell(ByVal grid As TrayDB.frmDataGrid, ByVal nRow As Integer, ByVal nCol As Integer)
        ' CurrentCell is set before the MouseUp is raised, so commands that act on the current
        ' column find this cell; the event lands 2 pixels inside the cell's top-left corner.
        grid.Datagrid1.CurrentCell = New DataGridCell(nRow, nCol)
        Dim r As Rectangle = grid.Datagrid1.GetCellBounds(nRow, nCol)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + 2, 0)
        DataTests.Raise(grid.Datagrid1, "MouseUp", e)
    End Sub

    ''' <summary>Answers the next Font or Color dialog as a user does: picks the named entries of
    ''' its lists, or types the red, green and blue values, then presses OK.</summary>
    Private Shared Sub Choose(ByVal boxes As Answers, ParamArray sChoices() As String)
        ' The handler is chained: any form other than Font or Color goes to the previous handler,
        ' and this one removes itself on first use, so it answers a single dialog.
        Dim previous As Func(Of Form, Boolean) = boxes.Handler
        boxes.Handler = Function(f)
                            If f.Text <> "Font" AndAlso f.Text <> "Color" Then Return previous(f)
                            boxes.Handler = previous
                            Dim ctls As List(Of Control) = Answers.All(f).ToList
                            If f.Text = "Color" Then
                                ' The three right-most text boxes of the Color dialog, taken top
                                ' to bottom, get red, green and blue; for example Choose(boxes,
                                ' "0", "0", "255") types 0, 0 and 255 for blue.
                                Dim rgb As TextBox() = ctls.OfType(Of TextBox).OrderByDescending(Function(t) t.Left).Take(3).OrderBy(Function(t) t.Top).ToArray
                                For i As Integer = 0 To 2
                                    ' A KeyPress with the first character is raised before Text is
                                    ' set, so the box sees a typed key as well as the new text.
                                    DataTests.Raise(rgb(i), "KeyPress", New KeyPressEventArgs(sChoices(i)(0)))
                                    rgb(i).Text = sChoices(i)
                                Next
                            Else
                                For Each lst As ListControl In ctls.OfType(Of ListControl)
                                    ' ListBox and ComboBox both keep Items as an IList, so one
                                    ' loop can match entries by their text.
                                    Dim items As IList = If(TypeOf lst Is ListBox, CType(CType(lst, ListBox).Items, IList), CType(CType(lst, ComboBox).Items, IList))
                                    For Each o As Object In items
                                        ' Every list selects any entry whose text is one of the
                                        ' choices, so a single call sets the family, style and
                                        ' size lists and the colour together.
                                        If sChoices.Contains(o.ToString) Then lst.SelectedIndex = items.IndexOf(o)
                                    Next
                                Next
                            End If
                            ctls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                            Return True
                        End Function
    End Sub

    Private Shared Function Header(ByVal grid As TrayDB.frmDataGrid, ByVal nCol As Integer) As String
        Return grid.Datagrid1.TableStyles(0).GridColumnStyles(nCol).HeaderText
    End Function

    Private Shared Function Saved(ByVal sDir As String) As String()
        ' The seven tests below read fixed line positions of this file after btnAdd or Save As has
        ' written it.
        Return File.ReadAllLines(Path.Combine(sDir, "Grid.sql"))
    End Function

    ''' <summary>The colour of a cell's corner, or centre, as the grid draws it.</summary>
    Private Shared Function CellColor(ByVal grid As TrayDB.frmDataGrid, ByVal nRow As Integer, ByVal nCol As Integer, Optional ByVal bCentre As Boolean = False) As Integer
        ' The whole grid is drawn and one pixel read: 2 pixels inside the cell's top-left for its
        ' back colour, or the centre, which the image test uses to see the picture drawn in the
        ' cell.
        Using bmp As New Bitmap(grid.Datagrid1.Width, grid.Datagrid1.Height)
            grid.Datagrid1.DrawToBitmap(bmp, New Rectangle(Point.Empty, bmp.Size))
            Dim r As Rectangle = grid.Datagrid1.GetCellBounds(nRow, nCol)
            Return If(bCentre, bmp.GetPixel(r.X + r.Width \ 2, r.Y + r.Height \ 2), bmp.GetPixel(r.X + 2, r.Y + 2)).ToArgb
        End Using
    End Function

    <Fact>
    Public Sub ColumnNamesAndAppearanceAreKeptInTheQuery()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Customers(boxes, sDir)
            Dim headers As New List(Of String), colors As New List(Of Integer), aSaved As String() = Nothing
            ' Three grids open: in the first, column 1 is renamed and given a font; in the second,
            ' it gets a blue back colour; the third is only read; each grid after the first is
            ' opened by an option of the one before.
            Grids(frm, boxes,
                Sub(grid)
                    ClickCell(grid, 0, 1)
                    boxes.Add("Full name")
                    ' The name box is answered with Full name; clearing the name brings back
                    ' [Name], which is the second header recorded.
                    grid.mnuSetCurrentColumnName.PerformClick()
                    headers.Add(Header(grid, 1))
                    grid.mnuClearCurrentColumnName.PerformClick()
                    headers.Add(Header(grid, 1))
                    boxes.Add("Full name")
                    grid.mnuSetCurrentColumnName.PerformClick()
                    ' Family, style, size and colour are picked by the text of their entries in
                    ' the Font dialog.
                    Choose(boxes, "DejaVu Serif", "Bold", "12", "Red")
                    grid.mnuFontName.PerformClick()
                End Sub,
                Sub(grid)
                    ClickCell(grid, 0, 1)
                    Choose(boxes, "0", "0", "255")
                    grid.mnuBackColor.PerformClick()
                End Sub,
                Sub(grid)
                    headers.Add(Header(grid, 1))
                    colors.Add(CellColor(grid, 0, 1))
                End Sub)
            frm.btnAdd.PerformClick()
            aSaved = Saved(sDir)
            Grids(frm, boxes,
                Sub(grid)
                    ClickCell(grid, 0, 1)
                    ' Resetting the appearance reopens the grid, and column 1 then draws white.
                    grid.mnuResetColumnAppearance.PerformClick()
                End Sub,
                Sub(grid) colors.Add(CellColor(grid, 0, 1)))
            Assert.Equal({"Full name", "[Name]", "Full name"}, headers)
            Assert.Equal({Color.Blue.ToArgb, Color.White.ToArgb}, colors)
            ' The saved column list puts the new name in place of [Name], keeps the other fields
            ' in brackets and ends with a comma.
            Assert.Contains("[CustomerID],Full name,[Joined],[Active],[CityID],[Picture],", aSaved)
            ' The appearance line holds the field, family, size, style 1 for Bold, then the fore
            ' and back colours as ARGB integers.
            Assert.Contains("Name|DejaVu Serif,12,1," & Color.Red.ToArgb & "," & Color.Blue.ToArgb, aSaved)
            frm.btnAdd.PerformClick()
            ' After the reset and a second save, a line reading exactly Name is still present.
            Assert.Contains("Name", Saved(sDir))
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub FontOnANewQueryIsDrawnAndSaved()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            ' Unlike Customers, this query is not saved before the font is set, so the font goes
            ' onto a query that has no name yet.
            Dim frm As TrayDB.frmMain = DataTests.OpenAccess(boxes, DataTests.SampleFile(sDir))
            frm.cboTables.SelectedIndex = 1
            frm.btnSelectAll.PerformClick()
            Dim nColor As Integer
            Grids(frm, boxes,
                Sub(grid)
                    ClickCell(grid, 0, 1)
                    Choose(boxes, "DejaVu Serif", "Bold", "12", "Red")
                    grid.mnuFontName.PerformClick()
                End Sub,
                Sub(grid) nColor = CellColor(grid, 0, 1))
            ' A font comes with a yellow background until one is chosen.
            Assert.Equal(Color.Yellow.ToArgb, nColor)
            boxes.Add("Grid")
            frm.btnSaveAs.PerformClick()
            ' -256 is the ARGB integer of yellow (FFFFFF00), the back colour that came with the
            ' font.
            Assert.Contains("Name|DejaVu Serif,12,1," & Color.Red.ToArgb & ",-256", Saved(sDir))
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub OptionsSetPagingTitleAndTooltip()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Customers(boxes, sDir)
            Dim seen As New List(Of String)
            ' Hide Sort Field toggles: the first click leaves column 0 at width 0, and the second
            ' gives it width 100 again.
            Grids(frm, boxes,
                Sub(grid) grid.mnuHideSortField.PerformClick(),
                Sub(grid)
                    seen.Add(grid.Datagrid1.TableStyles(0).GridColumnStyles(0).Width.ToString)
                    grid.mnuHideSortField.PerformClick()
                End Sub,
                Sub(grid)
                    seen.Add(grid.Datagrid1.TableStyles(0).GridColumnStyles(0).Width.ToString)
                    boxes.Add("4")
                    grid.mnuPageSize.PerformClick()
                End Sub,
                Sub(grid)
                    ' With a page size of 4 the records label ends " of 3" and the page holds rows
                    ' 1,2,3,4.
                    seen.Add(grid.lblRecords.Text & ":" & DataTests.Page(grid))
                    ' Going to the last record shows on the next grid, whose page is 9,10,11,12.
                    grid.mnuGoToLastRec.PerformClick()
                    boxes.Add("2")
                    ' Column 2 answers both boxes, so the caption after clicking row 1 and the
                    ' tooltip over row 2 both come from Name: Bob Brown and Carol Clark.
                    grid.mnuColToDisplayAsRecTitle.PerformClick()
                    boxes.Add("2")
                    grid.mnuEnableToolTipInColumn.PerformClick()
                    ClickCell(grid, 1, 0)
                    seen.Add(grid.Datagrid1.CaptionText)
                    Dim r As Rectangle = grid.Datagrid1.GetCellBounds(2, 0)
                    ' Moving the pointer 2 pixels inside the first cell of row 2 is what makes the
                    ' grid set its tooltip.
                    DataTests.Raise(grid.Datagrid1, "MouseMove", New MouseEventArgs(MouseButtons.None, 0, r.X + 2, r.Y + 2, 0))
                    seen.Add(grid.ToolTip1.GetToolTip(grid.Datagrid1))
                    boxes.Add("4")
                    grid.mnuPageSize.PerformClick()
                End Sub,
                Sub(grid) seen.Add(DataTests.Page(grid)))
            Assert.Equal({"0", "100", " of 3:1,2,3,4", "Bob Brown", "Carol Clark", "9,10,11,12"}, seen)
            frm.btnAdd.PerformClick()
            ' Of the saved lines after the first 20, the next seven start with the page size 4 and
            ' end with True.
            Assert.Equal({"4", "", "1", "1", "0", "0", "True"}, Saved(sDir).Skip(20).Take(7))
            Install.ExitProgram(frm)
        End Using
    End Sub

    Private Shared Function CellBox(ByVal grid As TrayDB.frmDataGrid, ByVal nCol As Integer) As TextBox
        ' The TextBox a text column edits with, which carries the memo and autocomplete settings.
        Return CType(grid.Datagrid1.TableStyles(0).GridColumnStyles(nCol), DataGridTextBoxColumn).TextBox
    End Function

    <Fact>
    Public Sub MemoAutoCompleteAndUniqueColumns()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Customers(boxes, sDir)
            Dim bMemo As Boolean, aCompletions As String() = Nothing
            Grids(frm, boxes,
                Sub(grid)
                    ClickCell(grid, 0, 1)
                    boxes.Add("2")
                    ' Column 2 becomes a memo field, so the next grid's edit box for
                    ' GridColumnStyles(1) is Multiline.
                    grid.mnuSetMemoFields.PerformClick()
                End Sub,
                Sub(grid)
                    bMemo = CellBox(grid, 1).Multiline
                    boxes.Add("2")
                    grid.mnuEnableAutoComplete.PerformClick()
                End Sub,
                Sub(grid)
                    CellBox(grid, 1).Text = "Zoe Zimmer"
                    ' Leave after typing adds the text to the autocomplete source, and the
                    ' reopened grid must still hold Zoe Zimmer.
                    DataTests.Raise(CellBox(grid, 1), "Leave")
                    boxes.Add("3")
                    grid.mnuColWithUniqueValue.PerformClick()
                    ClickCell(grid, 1, 0)
                    boxes.Add("100")
                    boxes.Add("1/2/2024")
                    ' Column 3 is made unique, and the copy of row 1 then takes CustomerID 100 and
                    ' Joined 1/2/2024, read month first, so the stored row is Bob Brown with
                    ' 2024-01-02; the unique-value box must be seen twice in all.
                    grid.btnCopyRow.PerformClick()
                End Sub,
                Sub(grid) aCompletions = CellBox(grid, 1).AutoCompleteCustomSource.Cast(Of String).ToArray)
            Assert.True(bMemo)
            Assert.Equal({"Zoe Zimmer"}, aCompletions)
            Assert.Equal(2, boxes.Seen.Where(Function(s) s = "COLUMN WITH UNIQUE VALUE: ").Count)
            Assert.Equal("Bob Brown|2024-01-02 00:00:00", DataTests.Sqlite(Path.Combine(sDir, "Samples.MDB"), "SELECT Name, Joined FROM Customers WHERE CustomerID = 100"))
            frm.btnAdd.PerformClick()
            Assert.Equal({"2", "17", "3", "2"}, Saved(sDir).Skip(31).Take(4))
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub WidthsAndWindowSizeComeBack()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Customers(boxes, sDir)
            Dim sizes As New List(Of String)
            ' The column and window widths set here must survive the grid closing; the second
            ' Grids call opens the grid afresh to read them back.
            Grids(frm, boxes, Sub(grid)
                                  grid.Datagrid1.TableStyles(0).GridColumnStyles(1).Width = 250
                                  grid.Width = 900
                              End Sub)
            Grids(frm, boxes, Sub(grid) sizes.Add(grid.Datagrid1.TableStyles(0).GridColumnStyles(1).Width & "," & grid.Width))
            Assert.Equal({"250,900"}, sizes)
            Assert.Equal("100", File.ReadAllLines(Path.Combine(sDir, "Grid.dat"))(0))
            Install.ExitProgram(frm)
        End Using
    End Sub

    ''' <summary>Answers the next folder dialog: the user browses to the folder and presses OK.</summary>
    Private Shared Sub Browse(ByVal boxes As Answers, ByVal grid As TrayDB.frmDataGrid, ByVal sFolder As String)
        ' Chained like Choose, this handler sets SelectedPath on the grid's own
        ' FolderBrowserDialog1 directly and then presses OK in the dialog.
        Dim previous As Func(Of Form, Boolean) = boxes.Handler
        boxes.Handler = Function(f)
                            If f.Text <> "Browse For Folder" Then Return previous(f)
                            boxes.Handler = previous
                            grid.FolderBrowserDialog1.SelectedPath = sFolder
                            Answers.All(f).OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                            Return True
                        End Function
    End Sub

    ''' <summary>A folder of the test with a red 40 x 30 picture, a.png.</summary>
    Private Shared Function Pictures(ByVal sDir As String) As String
        Dim sPics As String = Path.Combine(sDir, "pics")
        Directory.CreateDirectory(sPics)
        Using bmp As New Bitmap(40, 30)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.Red)
            End Using
            bmp.Save(Path.Combine(sPics, "a.png"), Imaging.ImageFormat.Png)
        End Using
        Return sPics
    End Function

    ''' <summary>The running picture viewer, if any.</summary>
    Private Shared Function ViewerProcess() As Process
        ' The first process whose command line names DisplayImage.exe; when none matches, the
        ' default pair gives a Key of Nothing.
        Return Child.Commands.FirstOrDefault(Function(c) c.Value.Contains("DisplayImage.exe")).Key
    End Function

    ''' <summary>Waits for the picture viewer that the grid starts and closes it. Gives its window
    ''' title, found on the display, and its arguments.</summary>
    Private Shared Function Viewer(ByVal sTitle As String) As Task(Of String)
        ' Runs on another task so it can wait for the viewer window while the test thread performs
        ' the click that starts the viewer.
        Return Task.Run(Function()
                            Dim sWindow As String = Child.Window(sTitle)
                            Dim cmd As KeyValuePair(Of Process, String) = Child.Commands.First(Function(c) c.Value.Contains("DisplayImage.exe"))
                            Dim p As Process = cmd.Key
                            ' The command line is split on NUL characters, and the argument after
                            ' DisplayImage.exe is the "path~fit" string.
                            Dim aArgs As String() = cmd.Value.Split(ControlChars.NullChar)
                            p.Kill()
                            p.WaitForExit()
                            ' If no window was found, the title is replaced by "", so the result
                            ' shows whether the window appeared, e.g. "a.png \(40 x 30\)
                            ' …/a.png~True".
                            Return If(sWindow = "", "", sTitle) & " " & aArgs(Array.FindIndex(aArgs, Function(a) a.EndsWith("DisplayImage.exe")) + 1)
                        End Function)
    End Function

    <Fact>
    Public Sub ImageColumnsDrawChooseAndOpenPictures()
        Dim sDir As String = Install.Fresh()
        Dim sPics As String = Pictures(sDir)
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Customers(boxes, sDir)
            Dim seen As New List(Of String)
            Grids(frm, boxes,
                Sub(grid)
                    ' Column 6 (index 5, Picture) gets the pictures folder as its image path and
                    ' then becomes the image field.
                    ClickCell(grid, 0, 5)
                    Browse(boxes, grid, sPics)
                    grid.mnuSetImagePath.PerformClick()
                    boxes.Add("6")
                    grid.mnuSetImageField.PerformClick()
                End Sub,
                Sub(grid)
                    ' The file box raised by a click on the image cell is answered with the full
                    ' path, yet only a.png is stored in the row.
                    boxes.Add(Path.Combine(sPics, "a.png"))
                    ClickCell(grid, 0, 5)
                End Sub,
                Sub(grid)
                    ' The centre pixel of the image cell is red, ffff0000, because the picture
                    ' itself is drawn in the cell.
                    seen.Add(Color.FromArgb(CellColor(grid, 0, 5, True)).Name)
                    Dim closer As Task(Of String) = Viewer("a.png \(40 x 30\)")
                    ClickCell(grid, 0, 5)
                    ' ViewerProcess is read before closer.Result is awaited: True means the click
                    ' returned only after the viewer had been closed, while after Allow Multiple
                    ' Preview Images the click returns with the viewer still running, giving
                    ' False.
                    seen.Add((ViewerProcess() Is Nothing) & " " & closer.Result)
                    grid.mnuAllowMultiplePreviewImages.PerformClick()
                    ' Toggling Auto Size Preview Image changes the fit flag passed to the viewer
                    ' from ~True to ~False.
                    grid.mnuAutoSizePreviewImage.PerformClick()
                    closer = Viewer("a.png \(40 x 30\)")
                    ClickCell(grid, 0, 5)
                    seen.Add((ViewerProcess() Is Nothing) & " " & closer.Result)
                End Sub)
            Assert.Equal({"ffff0000", "True a.png \(40 x 30\) " & sPics & "/a.png~True", "False a.png \(40 x 30\) " & sPics & "/a.png~False"}, seen)
            Assert.Equal("a.png", DataTests.Sqlite(Path.Combine(sDir, "Samples.MDB"), "SELECT Picture FROM Customers WHERE CustomerID = 1"))
            frm.btnAdd.PerformClick()
            ' Of the saved lines after the first 21, the next seven start with the image column 6
            ' and end with the folder followed by a slash.
            Assert.Equal({"6", "0", "0", "0", "0", "False", sPics & "/"}, Saved(sDir).Skip(21).Take(7))
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub AttachmentsOpenWithTheLauncherAndPreview()
        Dim sDir As String = Install.Fresh()
        Dim sPics As String = Pictures(sDir)
        ' sLaunched is the file that Child.Recorder pairs with launch.sh; Child.Recorded reads
        ' back what the launcher was given.
        Dim sLauncher As String = Path.Combine(sDir, "launch.sh"), sLaunched As String = Child.Recorder(sLauncher)
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Customers(boxes, sDir)
            Dim seen As New List(Of String)
            Grids(frm, boxes,
                Sub(grid)
                    ClickCell(grid, 0, 5)
                    Browse(boxes, grid, sPics)
                    grid.mnuSetAttachPath.PerformClick()
                    boxes.Add("6")
                    grid.mnuSetAttachField.PerformClick()
                End Sub,
                Sub(grid)
                    boxes.Add(Path.Combine(sPics, "a.png"))
                    ClickCell(grid, 0, 5)
                    boxes.Add(sLauncher)
                    grid.mnuSetAttachmenLauncher.PerformClick()
                    ClickCell(grid, 0, 5)
                    ' With the launcher set, the click hands it the full path of a.png.
                    seen.Add(Child.Recorded(sLaunched))
                    ' The record is deleted and the launcher cleared before the next click; after
                    ' the one-second sleep, File.Exists then shows that this click started
                    ' nothing.
                    File.Delete(sLaunched)
                    grid.mnuClearAttachmentLauncher.PerformClick()
                    ClickCell(grid, 0, 5)
                    ' The pointer comes from another row, and the preview shows with the tooltip off.
                    Dim r As Rectangle = grid.Datagrid1.GetCellBounds(1, 0)
                    DataTests.Raise(grid.Datagrid1, "MouseMove", New MouseEventArgs(MouseButtons.None, 0, r.X + 2, r.Y + 2, 0))
                    ' Tooltip column 0 turns the tooltip off before the preview is shown.
                    boxes.Add("0")
                    grid.mnuEnableToolTipInColumn.PerformClick()
                    grid.mnuAutoPreview.PerformClick()
                    grid.mnuPreviewWinTopMost.PerformClick()
                    r = grid.Datagrid1.GetCellBounds(0, 5)
                    DataTests.Raise(grid.Datagrid1, "MouseMove", New MouseEventArgs(MouseButtons.None, 0, r.X + 2, r.Y + 2, 0))
                    ' Moving onto the attachment cell with Auto Preview on must leave exactly one
                    ' frmPicture open, titled with the name and size, visible and top-most.
                    Dim pict As TrayDB.frmPicture = Application.OpenForms.OfType(Of TrayDB.frmPicture).Single
                    seen.Add(pict.Text & " " & pict.Visible & " " & pict.TopMost)
                    pict.Close()
                    grid.btnUpdate.PerformClick()
                End Sub)
            Assert.Equal({sPics & "/a.png", sPics & "/a.png (40 x 30) True True"}, seen)
            Threading.Thread.Sleep(1000)
            Assert.False(File.Exists(sLaunched))
            Assert.Equal("a.png", DataTests.Sqlite(Path.Combine(sDir, "Samples.MDB"), "SELECT Picture FROM Customers WHERE CustomerID = 1"))
            frm.btnAdd.PerformClick()
            ' Only attachment path index 5, column 6, holds the folder: five empty entries, the
            ' folder, then 250 empty ones, 256 in all; joining five empty strings gives four
            ' commas.
            Assert.Equal({"6", String.Join(",", Enumerable.Repeat("", 5)) & "," & sPics & "/" & String.Join(",", Enumerable.Repeat("", 251))}, Saved(sDir).Skip(29).Take(2))
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub PreviewOfAPictureThatCannotBeReadClosesOnlyItsWindow()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Install.Start(boxes)
            For Each bFit As Boolean In {False, True}
                ' Pictures writes a valid a.png on each pass, and the file is overwritten only
                ' after the window shows, so each menu command's reload fails.
                Dim pict As New TrayDB.frmPicture With {.IMAGE_FILE = Path.Combine(Pictures(sDir), "a.png"), .AUTO_FIT = True}
                pict.Show()
                File.WriteAllText(Path.Combine(sDir, "pics", "a.png"), "not a picture")
                If bFit Then pict.mnuFitWindow.PerformClick() Else pict.mnuOriginalSize.PerformClick()
                Assert.True(pict.IsDisposed)
            Next
            ' One ERROR box is raised per pass, and the main window stays open for ExitProgram.
            Assert.Equal(2, boxes.Seen.Where(Function(s) s.StartsWith("ERROR: ")).Count)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub ImportAddsRowsForFiles()
        Dim sDir As String = Install.Fresh()
        Dim sPics As String = Pictures(sDir)
        File.Copy(Path.Combine(sPics, "a.png"), Path.Combine(sPics, "b.png"))
        ' Times of 05:06:07 and 17:06:07 on 2024-03-04 become the row names 20240304050607 and
        ' 20240304170607 when the files are imported by date and time.
        File.SetLastWriteTime(Path.Combine(sPics, "a.png"), New DateTime(2024, 3, 4, 5, 6, 7))
        File.SetLastWriteTime(Path.Combine(sPics, "b.png"), New DateTime(2024, 3, 4, 17, 6, 7))
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Customers(boxes, sDir)
            Dim aNew As String() = Nothing
            Grids(frm, boxes,
                Sub(grid)
                    ' Column 2 (Name) is auto-filled and column 6 becomes the default image
                    ' column; importing a.png then adds a row named a whose Picture is a.png.
                    boxes.Add("2")
                    grid.mnuAutoFillColumn.PerformClick()
                    boxes.Add("6")
                    grid.mnuDefaultImageColumn.PerformClick()
                    grid.mnuAutoFillCurrentDate.PerformClick()
                    boxes.Add(Path.Combine(sPics, "a.png"))
                    grid.btnImportImage.PerformClick()
                End Sub,
                Sub(grid)
                    Browse(boxes, grid, sPics)
                    ' Each folder import adds both files, named first by file name and then by
                    ' date and time, and reports "2 files imported" each time.
                    grid.mnuImportUsingFileName.PerformClick()
                    Browse(boxes, grid, sPics)
                    grid.mnuImportUsingDateTime.PerformClick()
                    Dim dt As Data.DataTable = CType(grid.Datagrid1.DataSource, Data.DataSet).Tables("Customers")
                    Dim nRows As Integer = dt.Rows.Count
                    ' Clicking the row just past the last one starts a new row, which must have an
                    ' empty Name, Active False and today's date in Joined.
                    ClickCell(grid, nRows, 0)
                    aNew = dt.Rows.Cast(Of Data.DataRow).Skip(nRows).Select(Function(r) r("Name").ToString & "|" & r("Active").ToString & "|" & CDate(r("Joined")).Date.Equals(Date.Today)).ToArray
                End Sub)
            Assert.Equal(2, boxes.Seen.Where(Function(s) s = "IMPORT IMAGES FROM FOLDER: 2 files imported.").Count)
            ' Only rows after CustomerID 12 that were joined today are listed, in the order they
            ' were added.
            Assert.Equal("a|a.png,a|a.png,b|b.png,20240304050607|a.png,20240304170607|b.png", DataTests.Sqlite(Path.Combine(sDir, "Samples.MDB"), "SELECT group_concat(Name || '|' || Picture) FROM Customers WHERE CustomerID > 12 AND date(Joined) = date('now', 'localtime')"))
            Assert.Equal({"|False|True"}, aNew)
            Install.ExitProgram(frm)
        End Using
    End Sub

End Class
