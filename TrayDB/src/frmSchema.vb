Option Explicit On 
Imports System.ComponentModel

Public Class frmSchema
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the field chosen on the second tree selection, read back through FIELD_TO_DISPLAY.
    ''' </summary>
    Dim sFldtD As String
    ''' <summary>
    ''' Set through SCHEMA before the form loads. It is a jagged array: in each element, item 0 is a
    ''' table name and items from 1 onward are that table's field names.
    ''' </summary>
    Dim arrSCA As Array
    Dim sTbl As String
    Dim sFld As String

    ''' <summary>
    ''' Builds one root node per table with its fields as children, then restores the saved window
    ''' geometry from hshAppSettings. A missing left or top falls back to 0, and a missing width or
    ''' height keeps the designer size.
    ''' </summary>
    Private Sub frmSchema_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim nCount As Integer
        Dim nBranch As Integer
        Dim Node As TreeNode
        Dim sLeft, [sTop], sWidth, sHeight As String

        For nCount = 0 To arrSCA.GetLength(0) - 1
            trvSchema.Nodes.Add(New TreeNode(CType(arrSCA(nCount)(0), String)))
            Node = trvSchema.Nodes(nCount)
            For nBranch = 1 To arrSCA(nCount).getlength(0) - 1
                ' Inserting at nBranch - 1 keeps the child nodes in the array's order from index
                ' 1.
                Node.Nodes.Insert(nBranch - 1, New TreeNode(CType(arrSCA(nCount)(nBranch), String)))
            Next
        Next

        'Windows Size & Location
        sLeft = CStr(hshAppSettings("Schema_WindowsLeft"))
        [sTop] = CStr(hshAppSettings("Schema_WindowsTop"))
        sWidth = CStr(hshAppSettings("Schema_WindowsWidth"))
        sHeight = CStr(hshAppSettings("Schema_WindowsHeight"))

        If sLeft = "" Then
            Me.Left = 0
        Else
            ' Convert.ToInt16 throws on stored values outside the Int16 range.
            Me.Left = Convert.ToInt16(sLeft)
        End If
        If [sTop] = "" Then
            Me.Top = 0
        Else
            Me.Top = Convert.ToInt16([sTop])
        End If
        If sWidth <> "" Then Me.Width = Convert.ToInt16(sWidth)
        If sHeight <> "" Then Me.Height = Convert.ToInt16(sHeight)
    End Sub

    ''' <summary>
    ''' Picking is two-step: the first field node chosen sets TABLE and FIELD and prompts for
    ''' another; the next field node sets FIELD_TO_DISPLAY and closes the form.
    ''' </summary>
    Private Sub trvSchema_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvSchema.AfterSelect
        Dim sFullPath As String

        'Get node path
        sFullPath = trvSchema.SelectedNode.FullPath
        ' Table nodes have no backslash in their path and are ignored. For example, "Orders\Total"
        ' gives table "Orders" and field "Total".
        If sFullPath.IndexOf("\") > 0 Then
            If sTbl Is Nothing Then
                'Get table name
                sTbl = sFullPath.Substring(0, sFullPath.IndexOf("\"))

                'Get field name
                sFld = sFullPath.Substring(sFullPath.IndexOf("\") + 1)

                MessageBox.Show("Select Field To Display.", "DISPLAY NAME", MessageBoxButtons.OK, MessageBoxIcon.Information)
                bCancelflag = False
            Else
                ' Only the field part of the second pick is kept, and its table is not compared
                ' with sTbl.
                sFldtD = sFullPath.Substring(sFullPath.IndexOf("\") + 1)
                Me.Close()
            End If
        End If
    End Sub

    Public WriteOnly Property SCHEMA() As Array
        Set(ByVal Value As Array)
            arrSCA = Value
        End Set
    End Property

    Public ReadOnly Property TABLE() As String
        Get
            Return sTbl
        End Get
    End Property
    Public ReadOnly Property [FIELD]() As String
        Get
            Return sFld
        End Get
    End Property

    ''' <summary>
    ''' Geometry is saved on every close, whichever button or path closed the form.
    ''' </summary>
    Private Sub frmSchema_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        hshAppSettings("Schema_WindowsLeft") = Me.Left
        hshAppSettings("Schema_WindowsTop") = Me.Top
        hshAppSettings("Schema_WindowsWidth") = Me.Width
        hshAppSettings("Schema_WindowsHeight") = Me.Height
    End Sub

    Private Sub frmSchema_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Changing Width raises Resize again, so a height that is too small is corrected on that
        ' nested call.
        If Me.Width < 300 Then
            Me.Width = 300
        ElseIf Me.Height < 300 Then
            Me.Height = 300
        Else

            ' The tree fills the client area except for a 30-pixel strip that holds the buttons.
            ' For example, a tree 400 wide with 75-wide buttons gives OK left CInt(97.5) = 98 and
            ' Cancel left CInt(227.5) = 228.
            trvSchema.Width = Me.ClientSize.Width
            trvSchema.Height = Me.ClientSize.Height - 30

            btnOK.Left = CInt(0.3 * (Me.trvSchema.Width - Me.btnOK.Width))
            btnOK.Top = Me.trvSchema.Top + Me.trvSchema.Height + 3

            btnCancel.Left = CInt(0.7 * (Me.trvSchema.Width - Me.btnCancel.Width))
            btnCancel.Top = btnOK.Top

        End If
    End Sub

    Public ReadOnly Property FIELD_TO_DISPLAY() As String
        Get
            Return sFldtD
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The flag is cleared even if no field was chosen, so FIELD_TO_DISPLAY can still be
        ' Nothing here.
        bCancelflag = False
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        bCancelflag = True
        Me.Close()
    End Sub
End Class
