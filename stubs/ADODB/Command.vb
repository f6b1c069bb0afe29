' Stands in for ADO's Command, Parameter and Parameters (the ADODB COM library):
' SQL text run on SQLite, its parameters bound by name.
Imports System.Collections.Generic
Imports System.Data.SQLite

Public Class Command

    Public Property ActiveConnection As Connection
    Public Property CommandText As String
    Public ReadOnly Property Parameters As New Parameters

    Public Function CreateParameter(ByVal Name As String, ByVal Type As DataTypeEnum, ByVal Direction As ParameterDirectionEnum, ByVal Size As Integer, ByVal Value As Object) As Parameter
        ' This stub ignores Type, Direction and Size, unlike ADO, where they set the parameter's
        ' type, direction and size.
        Return New Parameter With {.Name = Name, .Value = Value}
    End Function

    Public Sub Execute()
        Using SQLiteCmd As SQLiteCommand = CreateSQLiteCommand()
            SQLiteCmd.ExecuteNonQuery()
        End Using
    End Sub

    Friend Function CreateSQLiteCommand() As SQLiteCommand
        Dim SQLiteCmd As New SQLiteCommand(CommandText, ActiveConnection.SQLite)
        For Each Param As Parameter In Parameters.Items
            SQLiteCmd.Parameters.AddWithValue(Param.Name, Param.Value)
        Next
        Return SQLiteCmd
    End Function

End Class

Public Class Parameter
    Friend Name As String
    Friend Value As Object
End Class

Public Class Parameters

    Friend Items As New List(Of Parameter)

    Public Sub Append(ByVal Param As Parameter)
        Items.Add(Param)
    End Sub

End Class
