' Stands in for ADO's Recordset and Field (the ADODB COM library): the rows that a query reads
' from SQLite, and AddNew/Update that insert a row into the table that the query selects FROM.
Imports System.Collections.Generic
Imports System.Data.SQLite
Imports System.Text.RegularExpressions

Public Class Recordset

    Private m_Connection As Connection
    Private m_Table As String
    Private m_Rows As New List(Of Dictionary(Of String, Object))
    Private m_Position As Integer
    Private m_NewRow As Dictionary(Of String, Object)

    ''' <summary>
    ''' This stub ignores CursorType and LockType and reads every row up front, unlike ADO, where
    ''' they choose the cursor and locking.
    ''' </summary>
    Public Sub Open(ByVal Source As Object, Optional ByVal ActiveConnection As Connection = Nothing, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenDynamic, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockOptimistic)
        Dim SourceCommand As Command = TryCast(Source, Command)
        If SourceCommand Is Nothing Then SourceCommand = New Command With {.ActiveConnection = ActiveConnection, .CommandText = CStr(Source)}
        m_Connection = SourceCommand.ActiveConnection
        m_Table = Regex.Match(SourceCommand.CommandText, "\bFROM\s+(\w+)", RegexOptions.IgnoreCase).Groups(1).Value
        m_Rows = ReadRows(SourceCommand.CreateSQLiteCommand())
        m_Position = 0
    End Sub

    Public ReadOnly Property RecordCount As Integer
        Get
            Return m_Rows.Count
        End Get
    End Property

    Public ReadOnly Property EOF As Boolean
        Get
            Return m_Position >= m_Rows.Count
        End Get
    End Property

    Public Sub MoveNext()
        m_Position += 1
    End Sub

    Public ReadOnly Property Fields(ByVal Name As String) As Field
        Get
            Return New Field(If(m_NewRow, m_Rows(m_Position)), Name)
        End Get
    End Property

    Public Sub AddNew()
        m_NewRow = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    End Sub

    Public Sub Update()
        ' This stub can only insert into the first table named after FROM, unlike ADO's Update.
        ' ADO's Update also saves edits made to the current row, while here Update without AddNew
        ' does not save them.
        Using Insert As New SQLiteCommand(String.Format("INSERT INTO {0} ({1}) VALUES (@{2})", m_Table, String.Join(", ", m_NewRow.Keys), String.Join(", @", m_NewRow.Keys)), m_Connection.SQLite)
            For Each NewField As KeyValuePair(Of String, Object) In m_NewRow
                Insert.Parameters.AddWithValue("@" & NewField.Key, NewField.Value)
            Next
            Insert.ExecuteNonQuery()
        End Using
        m_NewRow = Nothing
        m_Rows.AddRange(ReadRows(New SQLiteCommand("SELECT * FROM " & m_Table & " WHERE rowid = last_insert_rowid()", m_Connection.SQLite)))
        m_Position = m_Rows.Count - 1
    End Sub

    Public Sub Close()
        m_Rows.Clear()
    End Sub

    Private Shared Function ReadRows(ByVal Query As SQLiteCommand) As List(Of Dictionary(Of String, Object))
        Dim Rows As New List(Of Dictionary(Of String, Object))
        Using Query
            Using Reader As SQLiteDataReader = Query.ExecuteReader()
                While Reader.Read()
                    Dim Row As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                    For i As Integer = 0 To Reader.FieldCount - 1
                        Row(Reader.GetName(i)) = Reader.GetValue(i)
                    Next
                    Rows.Add(Row)
                End While
            End Using
        End Using
        Return Rows
    End Function

End Class

Public Class Field

    Private ReadOnly m_Row As Dictionary(Of String, Object)
    Private ReadOnly m_Name As String

    Friend Sub New(ByVal Row As Dictionary(Of String, Object), ByVal Name As String)
        m_Row = Row
        m_Name = Name
    End Sub

    Public Property Value As Object
        Get
            Return m_Row(m_Name)
        End Get
        Set(ByVal NewValue As Object)
            m_Row(m_Name) = NewValue
        End Set
    End Property

End Class
