' Stands in for ADO's Connection (the ADODB COM library): an open SQLite database file.
Imports System.Data.SQLite

Public Class Connection

    Friend SQLite As SQLiteConnection

    Public Sub Open(ByVal ConnectionString As String)
        SQLite = New SQLiteConnection(ConnectionString)
        SQLite.Open()
    End Sub

    Public Sub Execute(ByVal CommandText As String)
        Using SQLiteCmd As New SQLiteCommand(CommandText, SQLite)
            SQLiteCmd.ExecuteNonQuery()
        End Using
    End Sub

End Class
