Option Explicit On

Imports System.IO

''' <summary>
''' The settings file behind hshAppSettings: one key=value line a setting, as DisplayImage.cfg
''' keeps them.
''' </summary>
Public Class CDSSLIB

    ''' <summary>A failed load gives a table whose "ERROR" key holds the message.</summary>
    Public Shared Function LOADHASHFILE(ByVal sFile As String) As Hashtable
        Dim hsh As New Hashtable
        Try
            For Each sLine As String In File.ReadAllLines(sFile)
                Dim nPos As Integer = sLine.IndexOf("=")
                If nPos > 0 Then hsh(sLine.Substring(0, nPos)) = sLine.Substring(nPos + 1)
            Next
        Catch ex As Exception
            hsh("ERROR") = ex.Message
        End Try
        Return hsh
    End Function

    ''' <summary>Returns "0", or "1" followed by the message when the file cannot be written.</summary>
    Public Shared Function SAVEHASHFILE(ByVal sFile As String, ByVal hsh As Hashtable) As String
        Try
            Using sw As New StreamWriter(sFile, False)
                For Each oEntry As DictionaryEntry In hsh
                    sw.WriteLine(CStr(oEntry.Key) & "=" & CStr(oEntry.Value))
                Next
            End Using
            Return "0"
        Catch ex As Exception
            Return "1" & ex.Message
        End Try
    End Function

End Class
