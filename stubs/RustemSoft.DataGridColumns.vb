' Stand-in for the RustemSoft DataGridColumns library, which cannot be had here: the column styles,
' the cell-format event and the licence activation object that frmMain and frmDataGrid call.
Namespace Global.RustemSoft.DataGridColumns

    Public Delegate Sub FormatCellEventHandler(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)

    Public Class DataGridFormatCellEventArgs
        Inherits EventArgs
        Public Column As Integer
        Public Row As Integer
        Public TextFont As Font
        Public ForeBrush As Brush
        Public BackBrush As Brush
    End Class

    ''' <summary>A text column that asks its SetCellFormat handlers for each cell's font and brushes.</summary>
    Public Class DataGridFormattableTextBoxColumn
        Inherits DataGridTextBoxColumn

        Public Event SetCellFormat As FormatCellEventHandler
        Private ReadOnly nColumn As Integer

        Public Sub New(ByVal column As Integer)
            nColumn = column
        End Sub

        Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
            Dim e As New DataGridFormatCellEventArgs With {.Column = nColumn, .Row = rowNum, .ForeBrush = foreBrush, .BackBrush = backBrush}
            RaiseEvent SetCellFormat(Me, e)
            If e.TextFont Is Nothing Then
                MyBase.Paint(g, bounds, source, rowNum, e.BackBrush, e.ForeBrush, alignToRight)
            Else
                g.FillRectangle(e.BackBrush, bounds)
                Dim oValue As Object = GetColumnValueAtRow(source, rowNum)
                Dim sText As String = If(IsDBNull(oValue) OrElse oValue Is Nothing, NullText, oValue.ToString)
                Dim fmt As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.DrawString(sText, e.TextFont, e.ForeBrush, RectangleF.op_Implicit(bounds), fmt)
            End If
        End Sub
    End Class

    ''' <summary>A column whose cells hold picture file names, drawn from PicturesPath and fitted to the cell.</summary>
    Public Class DataGridPictureColumn
        Inherits DataGridTextBoxColumn

        Public PicturesPath As String

        Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
            Dim oValue As Object = GetColumnValueAtRow(source, rowNum)
            Dim sFile As String = PicturesPath & If(IsDBNull(oValue), "", CStr(oValue))
            If oValue Is Nothing OrElse IsDBNull(oValue) OrElse Not IO.File.Exists(sFile) Then
                MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
                Exit Sub
            End If
            g.FillRectangle(backBrush, bounds)
            Using img As Image = Image.FromFile(sFile)
                Dim fScale As Single = Math.Min(bounds.Width / img.Width, bounds.Height / img.Height)
                Dim w As Integer = CInt(img.Width * fScale), h As Integer = CInt(img.Height * fScale)
                g.DrawImage(img, bounds.X + (bounds.Width - w) \ 2, bounds.Y + (bounds.Height - h) \ 2, w, h)
            End Using
        End Sub
    End Class

    ''' <summary>The library's licence activation. This stand-in has no licence of its own to unlock.</summary>
    Public Class ActivateAssembly
        Public LicenseeName As String
        Public CompanyName As String

        Public Sub Activate()
        End Sub
    End Class

End Namespace
