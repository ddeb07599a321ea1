' Stand-in for the JRO (Jet and Replication Objects) COM library, which cannot be had here: it
' joins the OleDb stand-in and compacts the Access file, an SQLite database, through the same engine.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.JRO

    Public Class JetEngine

        ''' <summary>Writes a compacted copy of the source database to the destination's Data Source.</summary>
        Public Sub CompactDatabase(ByVal sSourceConnection As String, ByVal sDestConnection As String)
            Dim csbSource As New DbConnectionStringBuilder With {.ConnectionString = sSourceConnection}
            Dim csbDest As New DbConnectionStringBuilder With {.ConnectionString = sDestConnection}
            ' Jet takes Windows paths; the engine here wants the system's separators.
            Using cn As New SqliteConnection("Data Source=" & CStr(csbSource("Data Source")).Replace("\", IO.Path.DirectorySeparatorChar))
                cn.Open()
                Using cmd As DbCommand = cn.CreateCommand
                    cmd.CommandText = "VACUUM INTO @dest"
                    cmd.Parameters.Add(New SqliteParameter("@dest", CStr(csbDest("Data Source")).Replace("\", IO.Path.DirectorySeparatorChar)))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Class

End Namespace
