Imports System.Reflection

''' <summary>
''' Answers the modal windows the program opens while a test drives it, in order: a DialogResult
''' presses that button, a String is typed into the window's first text box and confirmed, and with
''' no reply left a message box takes its first button, a window with Cancel is cancelled and any
''' other window is closed. Each window is recorded as "caption: text".
''' </summary>
Public Class Answers
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Public Handler As Func(Of Form, Boolean)
    Private ReadOnly replies As Queue(Of Object)
    Private ReadOnly handled As New HashSet(Of Form)
    Private ReadOnly tmr As New Timer With {.Interval = 50}

    Public Sub New(ParamArray answers() As Object)
        replies = New Queue(Of Object)(answers)
        AddHandler tmr.Tick, AddressOf Answer
        tmr.Start()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            ' A window is answered once it has loaded and been shown.
            If Not f.Modal OrElse Not f.Visible OrElse handled.Contains(f) OrElse Not CBool(GetType(Form).GetField("shown_raised", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)) Then Continue For
            handled.Add(f)
            AddHandler f.VisibleChanged, AddressOf Hidden
            Dim fldText As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Seen.Add(f.Text & ": " & If(fldText Is Nothing, "", CStr(fldText.GetValue(f))))
            ' Answered from the window's own queue, so that a box it opens is answered in turn.
            f.BeginInvoke(New Action(Sub() Respond(f, fldText)))
        Next
    End Sub

    ''' <summary>A dialog that was hidden may be shown again, and is then answered again.</summary>
    Private Sub Hidden(ByVal sender As Object, ByVal e As EventArgs)
        Dim f As Form = CType(sender, Form)
        If f.Visible Then Exit Sub
        handled.Remove(f)
        RemoveHandler f.VisibleChanged, AddressOf Hidden
    End Sub

    Private Sub Respond(ByVal f As Form, ByVal fldText As FieldInfo)
        If Handler IsNot Nothing AndAlso Handler(f) Then Exit Sub
        Dim reply As Object = If(replies.Count > 0, replies.Dequeue, Nothing)
        If TypeOf reply Is String AndAlso FirstTextBox(f) IsNot Nothing Then
            FirstTextBox(f).Text = CStr(reply)
            f.DialogResult = DialogResult.OK
        ElseIf TypeOf reply Is String Then
            ' A file dialog: the name goes into its editable combo box, then Open or Save. Mono's
            ' dialog draws thumbnails of the pictures it lists on a thread that waits for this one
            ' while it holds the lock that Open takes, so they are let finish first.
            For i As Integer = 1 To 20 : Application.DoEvents() : Threading.Thread.Sleep(25) : Next
            Dim cbo As ComboBox = All(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
            cbo.Text = CStr(reply)
            All(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open" OrElse b.Text.Replace("&", "") = "Save").PerformClick()
        ElseIf reply IsNot Nothing Then
            f.DialogResult = CType(reply, DialogResult)
        ElseIf fldText IsNot Nothing Then
            Dim buttons As MessageBoxButtons = CType(f.GetType.GetField("msgbox_buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), MessageBoxButtons)
            f.DialogResult = If(buttons = MessageBoxButtons.YesNo OrElse buttons = MessageBoxButtons.YesNoCancel, DialogResult.Yes, DialogResult.OK)
        Else
            Dim cancel As Button = All(f).OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Cancel")
            If cancel Is Nothing Then f.Close() Else cancel.PerformClick()
        End If
    End Sub

    Public Sub Add(ByVal answer As Object)
        replies.Enqueue(answer)
    End Sub

    Public Shared Function FirstTextBox(ByVal ctl As Control) As TextBox
        Return All(ctl).OfType(Of TextBox).FirstOrDefault
    End Function

    Public Shared Function All(ByVal ctl As Control) As IEnumerable(Of Control)
        Return ctl.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(All(c)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        tmr.Stop()
        tmr.Dispose()
    End Sub

End Class
