Partial Public NotInheritable Class win_ShowsDatabase

    ''' <summary>
    ''' GetShowsDatabase reads these after OK: the chosen show and, when the time row was shown, the
    ''' entered time.
    ''' </summary>
    Public ShowID As Integer
    Public ShowTime As Date

    Public Sub New(ByVal ShowOnly As Boolean, ByVal ShowID As Integer, ByVal ShowTime As Date)
        InitializeComponent()
        Me.ShowID = ShowID
        Me.ShowTime = ShowTime
        txtTime.Text = Format(ShowTime, "HH:mm")
        ' With ShowOnly set, the time row is collapsed, so cmdOK keeps the ShowTime that was
        ' passed in.
        If ShowOnly Then stpTime.Visibility = Visibility.Collapsed
        LoadShows()
    End Sub

    Private Sub LoadShows()
        ' Each call rebuilds the whole list from the Shows table, which is why add, edit and
        ' delete all call it afterwards.
        stpShows.Children.Clear()
        Dim ShowsRS As New ADODB.Recordset
        ShowsRS.Open("SELECT ShowID, ShowName, ShowDetails FROM Shows ORDER BY ShowName", cnCache, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Do Until ShowsRS.EOF
            ' A database null in ShowName or ShowDetails becomes an empty string, because DBNull's
            ' ToString returns one.
            Dim Item As New UC_ShowsListItem With {.Show = New ShowInfo With {.ShowID = CInt(ShowsRS.Fields("ShowID").Value), .ShowName = ShowsRS.Fields("ShowName").Value.ToString(), .ShowDetails = ShowsRS.Fields("ShowDetails").Value.ToString()}}
            ' Item is declared inside the loop, so each lambda captures its own row's show.
            AddHandler Item.MouseLeftButtonUp, Sub() ChooseShow(Item.Show.ShowID)
            AddHandler Item.EditClicked, Sub() EditShow(Item.Show)
            AddHandler Item.DeleteClicked, AddressOf DeleteShow
            stpShows.Children.Add(Item)
            ShowsRS.MoveNext()
        Loop
        ShowsRS.Close()
        ' Reapplies the current ShowID so the highlight survives the rebuild. If that show was
        ' deleted, no row is highlighted, but ShowID keeps the old value.
        ChooseShow(ShowID)
    End Sub

    ' Chooses a show and highlights its row.
    Private Sub ChooseShow(ByVal NewShowID As Integer)
        ShowID = NewShowID
        ' Visits every row, so the previous highlight is cleared while the new one is set.
        For Each Item As UC_ShowsListItem In stpShows.Children
            Item.Background = If(Item.Show.ShowID = ShowID, Brushes.LightSkyBlue, Brushes.Transparent)
        Next
    End Sub

    Private Sub cmdAddShow_ButtonClicked(sender As Object, e As MouseButtonEventArgs) Handles cmdAddShow.ButtonClicked
        Dim ShowName As String = InputBox("Name of the new show:", "Add show")
        ' InputBox returns an empty string on Cancel, so cancelling or giving no name adds
        ' nothing. The details prompt appears only after a name is given.
        If ShowName = "" Then Exit Sub
        NewCacheCommand("INSERT INTO Shows (ShowName, ShowDetails) VALUES (@ShowName, @ShowDetails)", "@ShowName", ShowName, "@ShowDetails", InputBox("Details of the new show:", "Add show")).Execute()
        LoadShows()
    End Sub

    Private Sub EditShow(ByVal Show As ShowInfo)
        Dim ShowName As String = InputBox("Name of the show:", "Edit show", Show.ShowName)
        If ShowName = "" Then Exit Sub
        ' Both prompts start with the current values. Cancelling the details prompt stores empty
        ' details.
        NewCacheCommand("UPDATE Shows SET ShowName = @ShowName, ShowDetails = @ShowDetails WHERE ShowID = @ShowID", "@ShowName", ShowName, "@ShowDetails", InputBox("Details of the show:", "Edit show", Show.ShowDetails), "@ShowID", Show.ShowID).Execute()
        LoadShows()
    End Sub

    Private Sub DeleteShow(ByVal ShowID As Integer)
        ' Only an explicit No stops the delete.
        If MsgBox("Delete this show?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        NewCacheCommand("DELETE FROM Shows WHERE ShowID = @ShowID", "@ShowID", ShowID).Execute()
        LoadShows()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As RoutedEventArgs) Handles cmdOK.Click
        ' The time is checked and stored only while the time row is visible, that is, outside
        ' ShowOnly mode.
        If stpTime.Visibility = Visibility.Visible Then
            If Not IsDate(txtTime.Text) Then
                MsgBox("Please enter the time as HH:mm.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            ' Keeps only the time of day, placed on Date.MinValue's day. For example, "20:15"
            ' gives Date.MinValue plus 20 hours 15 minutes.
            ShowTime = Date.MinValue.Add(CDate(txtTime.Text).TimeOfDay)
        End If
        ' Setting DialogResult closes the window and makes ShowDialog return True.
        DialogResult = True
    End Sub

End Class
