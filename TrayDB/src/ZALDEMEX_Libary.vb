Option Explicit On

Namespace Global.ZALDEMEX_ClassLibrary

    ''' <summary>A combo-box item: Text shows in the list, itemdata is the value behind it.</summary>
    Public Class ZALDEMEX_Libary
        Public Text As String
        Public itemdata As Object

        Public Sub New(ByVal sText As String, ByVal oData As Object)
            Text = sText
            itemdata = oData
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

End Namespace
