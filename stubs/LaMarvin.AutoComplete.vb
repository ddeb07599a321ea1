' Stand-in for the LaMarvin AutoComplete component, which cannot be had here: each text box or
' combo box given a namespace remembers what was typed into it and offers those entries as
' completions to every box of the same namespace.
Imports System.ComponentModel

Namespace Global.LaMarvin.Windows.Forms.AutoComplete

    Public Class FormManager
        Inherits Component
        Implements ISupportInitialize

        Private Shared ReadOnly hshEntries As New Dictionary(Of String, AutoCompleteStringCollection)
        Private ReadOnly hshNamespace As New Dictionary(Of Control, String)

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub SetNamespace(ByVal ctl As Control, ByVal sNamespace As String)
            If Not hshEntries.ContainsKey(sNamespace) Then hshEntries(sNamespace) = New AutoCompleteStringCollection
            hshNamespace(ctl) = sNamespace
            If TypeOf ctl Is TextBox Then
                With DirectCast(ctl, TextBox)
                    .AutoCompleteCustomSource = hshEntries(sNamespace)
                    .AutoCompleteSource = AutoCompleteSource.CustomSource
                    .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                End With
            ElseIf TypeOf ctl Is ComboBox Then
                With DirectCast(ctl, ComboBox)
                    .AutoCompleteCustomSource = hshEntries(sNamespace)
                    .AutoCompleteSource = AutoCompleteSource.CustomSource
                    .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                End With
            End If
            AddHandler ctl.Leave, AddressOf Remember
        End Sub

        Private Sub Remember(ByVal sender As Object, ByVal e As EventArgs)
            Dim ctl As Control = DirectCast(sender, Control)
            Dim entries As AutoCompleteStringCollection = hshEntries(hshNamespace(ctl))
            If ctl.Text <> "" AndAlso Not entries.Contains(ctl.Text) Then entries.Add(ctl.Text)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
