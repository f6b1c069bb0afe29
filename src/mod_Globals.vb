''' <summary>
''' Holds the one shared connection to the cache database file Cache.db, kept in a SpyCorder2 folder
''' under the user's local application data. OpenCache creates that folder, the connection and the
''' Schedule and Shows tables, and it must run before NewCacheCommand, SaveDEBUG or the shows dialog
''' use them. NewCacheCommand builds commands with named parameters on that connection.
''' GetShowsDatabase runs the shows dialog and hands back the chosen show, and the time through
''' ByRef.
''' </summary>
Module mod_Globals

    Public cnCache As ADODB.Connection

    Public Const FldAutoNumber As String = "AutoNumber"
    Public Const FldShowTime As String = "ShowTime"
    Public Const FldShowID As String = "ShowID"
    Public Const FldShowDay As String = "ShowDay"

    Public Const String_PLEASE_CHOOSE As String = "(please choose a show)"

    ''' <summary>
    ''' Computed once, when the module is first used. The folder exists only after OpenCache has
    ''' created it, so SaveDEBUG needs OpenCache to have run first.
    ''' </summary>
    Private ReadOnly CacheFolder As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SpyCorder2")

    Public Sub SaveDEBUG(ByVal Text As String)
        System.IO.File.AppendAllText(System.IO.Path.Combine(CacheFolder, "debug.log"), Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & Text & vbCrLf)
    End Sub

    Public Sub OpenCache()
        ' CreateDirectory does nothing when the folder already exists, so repeated starts are
        ' fine.
        System.IO.Directory.CreateDirectory(CacheFolder)
        cnCache = New ADODB.Connection
        cnCache.Open("Data Source=" & System.IO.Path.Combine(CacheFolder, "Cache.db"))
        ' IF NOT EXISTS keeps existing tables and rows on later starts. The Schedule columns match
        ' the Fld constants above.
        cnCache.Execute("CREATE TABLE IF NOT EXISTS Schedule (AutoNumber INTEGER PRIMARY KEY AUTOINCREMENT, ShowTime DATETIME, ShowID INTEGER, ShowDay INTEGER)")
        cnCache.Execute("CREATE TABLE IF NOT EXISTS Shows (ShowID INTEGER PRIMARY KEY AUTOINCREMENT, ShowName TEXT, ShowDetails TEXT)")
    End Sub

    ' A command on the cache database; Parameters holds pairs of a parameter's name and its value.
    Public Function NewCacheCommand(ByVal CommandText As String, ByVal ParamArray Parameters() As Object) As ADODB.Command
        Dim SQL As New ADODB.Command
        SQL.ActiveConnection = cnCache
        SQL.CommandText = CommandText
        ' Reads the arguments two at a time, so their count must be even. For example, ("@ShowID",
        ' 5) gives one parameter named @ShowID with value 5.
        For n As Integer = 0 To Parameters.Length - 1 Step 2
            ' Strings become adVarWChar and every other value becomes adInteger, including
            ' Nothing. The Size argument is Nothing, which is passed as 0.
            SQL.Parameters.Append(SQL.CreateParameter(Parameters(n), If(TypeOf Parameters(n + 1) Is String, ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adInteger), ADODB.ParameterDirectionEnum.adParamInput, Nothing, Parameters(n + 1)))
        Next
        Return SQL
    End Function

    ' Opens the shows database dialog; returns the chosen ShowID, or -2 when it is cancelled.
    Public Function GetShowsDatabase(ByVal ShowOnly As Boolean, ByVal ShowID As Integer, ByRef ShowTime As Date) As Integer
        Dim Dialog As New win_ShowsDatabase(ShowOnly, ShowID, ShowTime)
        ' ShowDialog returns a nullable Boolean, and only True counts. Closing the dialog any
        ' other way returns -2 and leaves the caller's ShowTime unchanged.
        If Dialog.ShowDialog() = True Then
            ShowTime = Dialog.ShowTime
            Return Dialog.ShowID
        End If
        Return -2
    End Function

End Module
