' Presents a weekly timetable of seven day lists, each filled from the Schedule table left-joined
' to Shows, and lets the user add, re-pick and delete single slots, generate hourly or two-hourly
' grids, clear days, and copy one day onto another or onto the whole week. InitializeSchedule must
' run first, because LoadTimetable adds the lists to stpDays in day order 1 to 7 and LoadDay finds
' day N at child N-1. SelectedDay, set by SelectionChanged, is the target of the day commands,
' while the week commands point it at each day in turn and then restore it. Each change goes to
' the database first, and then the affected day is rebuilt from a fresh query.
Partial Public NotInheritable Class UC_Schedule

    Private CurrentPresetScreen As PresetScreen = PresetScreen.psNothing
    ''' <summary>
    ''' -1 means no day has been clicked yet, and the single-day generate and clear commands check
    ''' for it before doing anything.
    ''' </summary>
    Private SelectedDay As Integer = -1
    ''' <summary>
    ''' Holds the item controls of the copied day. LoadDay later creates new items rather than
    ''' changing these, so pasting uses each slot's StartTime and ShowID as they were when the day
    ''' was copied.
    ''' </summary>
    Private CopyBuffer As New Collection

    Public Enum PresetScreen
        psPresets
        psShows
        psNothing
    End Enum

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The copy button stays off until SelectionChanged sets a day, and both paste buttons stay off
    ''' until cmdCopyDay has filled CopyBuffer.
    ''' </summary>
    Public Sub InitializeSchedule()
        LoadTimetable()
        cmdCopyDay.IsEnabled = False
        cmdPasteDay.IsEnabled = False
        cmdPasteWholeWeek.IsEnabled = False
        grdPleaseWait.Visibility = Windows.Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Runs when a day list raises AddSlotClicked. A returned ID of -2 ends the method with nothing
    ''' stored. Otherwise the slot is saved with the time left in DateHolder, and that day is
    ''' redrawn.
    ''' </summary>
    Private Sub AddNewSlotManual(ByVal Day As Integer)

        Dim NewDBID As Integer

        Dim DateHolder As DateTime

        NewDBID = GetShowsDatabase(False, -2, DateHolder)

        If NewDBID = -2 Then Exit Sub

        AddNewTimeSlot(Day, DateHolder, NewDBID)

        ' AddNewTimeSlot returns -1 when its lookup finds rows, and that result is ignored here,
        ' so the day reloads whether or not a row was added.
        Call LoadDay(Day, False)

    End Sub

    ''' <summary>
    ''' The day is selected first so that later copy and day commands act on it. As with adding, -2
    ''' from the picker leaves the slot's ShowID unchanged.
    ''' </summary>
    Private Sub SlotEditClicked(ByVal Day As Integer, DatabaseID As Long)

        SelectionChanged(Day)

        Dim DateHolder As DateTime
        Dim NewShowID As Integer = GetShowsDatabase(True, -2, DateHolder)
        If NewShowID <> -2 Then NewCacheCommand("UPDATE Schedule SET ShowID = @ShowID WHERE AutoNumber = @AutoNumber", "@ShowID", NewShowID, "@AutoNumber", DatabaseID).Execute()

        LoadDay(Day, False)

    End Sub

    ''' <summary>
    ''' Deletes only the one row whose AutoNumber belongs to the clicked item, and then rebuilds
    ''' that day's list.
    ''' </summary>
    Private Sub SlotDeleteClicked(ByVal Day As Integer, DatabaseID As Long)

        SelectionChanged(Day)

        NewCacheCommand("DELETE FROM Schedule WHERE AutoNumber = @AutoNumber", "@AutoNumber", DatabaseID).Execute()

        LoadDay(Day, False)

    End Sub

    ''' <summary>
    ''' Each list's Index is its day number, and the lists are added in order, so LoadDay can find
    ''' them by position.
    ''' </summary>
    Private Sub LoadTimetable()
        For Day As Integer = 1 To 7
            Dim DayList As New UC_Schedule_List With {.Index = Day}
            AddHandler DayList.DayClicked, AddressOf SelectionChanged
            AddHandler DayList.AddSlotClicked, AddressOf AddNewSlotManual
            stpDays.Children.Add(DayList)
            LoadDay(Day, False)
        Next
    End Sub

    Private Sub LoadDay(ByVal Day As Integer, ByVal HidePleaseWait As Boolean)

        ' The list is found by position, so day 3 maps to child index 2. The old items are cleared
        ' before the reload so that slots are not shown twice.
        Dim DayList As UC_Schedule_List = stpDays.Children(Day - 1)
        DayList.stpLIST.Children.Clear()

        Dim SlotsRS As New ADODB.Recordset
        ' The LEFT JOIN keeps slots whose ShowID matches no show. Their ShowName and ShowDetails
        ' come back null and become empty strings through ToString. ORDER BY ShowTime lists the
        ' slots in time order.
        SlotsRS.Open(NewCacheCommand("SELECT Schedule.AutoNumber, Schedule.ShowTime, Schedule.ShowID, Shows.ShowName, Shows.ShowDetails FROM Schedule LEFT JOIN Shows ON Shows.ShowID = Schedule.ShowID WHERE Schedule.ShowDay = @ShowDay ORDER BY Schedule.ShowTime", "@ShowDay", Day), , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Do Until SlotsRS.EOF
            Dim Slot As New UC_Schedule_List_Item
            Slot.ShowInfo = New ScheduleSlot With {.DatabaseID = CLng(SlotsRS.Fields(FldAutoNumber).Value), .ShowDay = Day, .StartTime = CDate(SlotsRS.Fields(FldShowTime).Value),
                .RecShowInfo = New ShowInfo With {.ShowID = CInt(SlotsRS.Fields(FldShowID).Value), .ShowName = SlotsRS.Fields("ShowName").Value.ToString(), .ShowDetails = SlotsRS.Fields("ShowDetails").Value.ToString()}}
            AddHandler Slot.EditClicked, AddressOf SlotEditClicked
            AddHandler Slot.DeleteClicked, AddressOf SlotDeleteClicked
            DayList.stpLIST.Children.Add(Slot)
            SlotsRS.MoveNext()
        Loop
        SlotsRS.Close()

        ' Only callers that first showed the overlay pass True, so that it is hidden after the
        ' last reload.
        If HidePleaseWait Then grdPleaseWait.Visibility = Windows.Visibility.Collapsed

    End Sub

    Private Sub ClearSelectedDayFromDatabase()
        ' Acts on whatever SelectedDay holds at the time, which is why the week loops assign it
        ' before each call.
        NewCacheCommand("DELETE FROM Schedule WHERE ShowDay = @ShowDay", "@ShowDay", SelectedDay).Execute()
    End Sub

    ' Shows the overlay and lets it draw before the work goes on.
    Private Sub ShowPLEASEWAIT()
        grdPleaseWait.Visibility = Windows.Visibility.Visible
        ' Invoking an empty delegate at Background priority returns only after the pending
        ' higher-priority work, rendering included, has run. That lets the overlay appear before
        ' the blocking database loop that follows.
        Dispatcher.Invoke(Sub()
                          End Sub, Windows.Threading.DispatcherPriority.Background)
    End Sub

    ''' <summary>
    ''' Marks only the list whose Index matches and unmarks every other one. Selecting any day makes
    ''' copying possible.
    ''' </summary>
    Private Sub SelectionChanged(ByVal NewSelection As Integer)
        For Each curDay As UC_Schedule_List In stpDays.Children
            If curDay.Index = NewSelection Then
                curDay.IsSelected = True
            Else
                curDay.IsSelected = False
            End If
        Next
        SelectedDay = NewSelection
        cmdCopyDay.IsEnabled = True
    End Sub

    Private Function GetShowDescription(ByVal ShowID As Integer) As String
        Dim Description As String = String_PLEASE_CHOOSE
        Select Case ShowID
            Case Is = -1
                Description = ""
            Case Is = 0
                Description = ""
            Case Else
                Description = ""
        End Select
        Description = Description & ""
        Return Description
    End Function

    ''' <summary>
    ''' Replaces the selected day with 24 empty slots (ShowID 0) at hours 0 to 23. Each time is an
    ''' hour offset from Date.MinValue, so n = 5 gives 05:00 on that base date.
    ''' </summary>
    Private Sub cmdSplitHour_ButtonClicked(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles cmdSplitHour.ButtonClicked

        If SelectedDay = -1 Then
            MsgBox("", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim MsgBoxResult As MsgBoxResult = MsgBox("" & vbCrLf & "" & vbCrLf & "" & vbCrLf & "" _
                                                  , MsgBoxStyle.Question Or MsgBoxStyle.YesNo)

        If MsgBoxResult = Windows.MessageBoxResult.No Then Exit Sub

        ' The day's old rows are removed before the new grid is inserted, and the day is reloaded
        ' only after all 24 inserts.
        ClearSelectedDayFromDatabase()

        ShowPLEASEWAIT()

        Dim n As Integer
        For n = 0 To 23
            AddNewTimeSlot(SelectedDay, DateAdd(DateInterval.Hour, n, Date.MinValue), 0)
        Next n

        LoadDay(SelectedDay, True)

    End Sub

    ''' <summary>
    ''' Returns Nothing when no list is marked. cmdCopyDay relies on its button being enabled only
    ''' after a selection.
    ''' </summary>
    Public Function SelectedDayListObject() As UC_Schedule_List
        For Each curDay As UC_Schedule_List In stpDays.Children
            If curDay.IsSelected Then
                Return curDay
            End If
        Next
        Return Nothing
    End Function

    Private Sub cmdSplitHour2_ButtonClicked(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles cmdSplitHour2.ButtonClicked

        If SelectedDay = -1 Then
            MsgBox("", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim MsgBoxResult As MsgBoxResult = MsgBox("" & vbCrLf & "" & vbCrLf & "" & vbCrLf & "" _
                                                  , MsgBoxStyle.Question Or MsgBoxStyle.YesNo)

        If MsgBoxResult = Windows.MessageBoxResult.No Then Exit Sub

        ClearSelectedDayFromDatabase()

        ShowPLEASEWAIT()

        Dim n As Integer
        ' Step 2 gives the hours 0, 2, ... 22, which is 12 slots, all with ShowID 0.
        For n = 0 To 23 Step 2
            AddNewTimeSlot(SelectedDay, DateAdd(DateInterval.Hour, n, Date.MinValue), 0)
        Next n

        LoadDay(SelectedDay, True)

    End Sub

    ''' <summary>
    ''' Deletes every slot on the selected day. No overlay is shown, because only one delete and one
    ''' reload follow.
    ''' </summary>
    Private Sub cmdClearDay_ButtonClicked(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles cmdClearDay.ButtonClicked

        If SelectedDay = -1 Then
            MsgBox("", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim MsgBoxResult As MsgBoxResult = MsgBox("" & vbCrLf & "" _
                                                  , MsgBoxStyle.Question Or MsgBoxStyle.YesNo)

        If MsgBoxResult = Windows.MessageBoxResult.No Then Exit Sub

        ClearSelectedDayFromDatabase()

        LoadDay(SelectedDay, False)

    End Sub

    ''' <summary>
    ''' Returns the new row's AutoNumber, or -1 when the lookup recordset already holds rows. The
    ''' new row is added through that same recordset, so the AutoNumber can be read right after
    ''' Update.
    ''' </summary>
    Private Function AddNewTimeSlot(ByVal selDay As Integer, ByVal selTime As Date, ByVal ShowID As Integer) As Integer

        Dim AllOK As Integer = 0

        Dim SQL As New ADODB.Command
        SQL.ActiveConnection = cnCache
        SQL.CommandText = "" & selDay & ""
        ' The time is bound as an adDate parameter and not written into the command text.
        SQL.Parameters.Append(SQL.CreateParameter("@" & FldShowTime, ADODB.DataTypeEnum.adDate, ADODB.ParameterDirectionEnum.adParamInput, Nothing, selTime))

        Dim SelectRS As New ADODB.Recordset
        SelectRS.Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        If SelectRS.RecordCount = 0 Then
            SelectRS.AddNew()
            SelectRS.Fields(FldShowTime).Value = CDate(Format(selTime, ""))
            SelectRS.Fields(FldShowID).Value = ShowID
            SelectRS.Fields(FldShowDay).Value = selDay
            SelectRS.Update()
            AllOK = CInt(SelectRS.Fields(FldAutoNumber).Value)
        Else
            AllOK = -1
        End If
        SelectRS.Close()

        Return AllOK
    End Function

    ''' <summary>
    ''' Rebuilds all seven days as hourly grids. SelectedDay is moved through 1 to 7 so the shared
    ''' clear routine can be reused, and it is put back afterwards.
    ''' </summary>
    Private Sub cmdSplitHour_Copy_ButtonClicked(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles cmdSplitHour_Copy.ButtonClicked

        Dim MsgBoxResult As MsgBoxResult = MsgBox("" & vbCrLf & "" & vbCrLf & "" _
                                                  , MsgBoxStyle.Question Or MsgBoxStyle.YesNo)

        If MsgBoxResult = Windows.MessageBoxResult.No Then Exit Sub

        Dim OldDay As Integer = SelectedDay

        ShowPLEASEWAIT()

        Dim Day As Integer
        For Day = 1 To 7
            SelectedDay = Day
            ClearSelectedDayFromDatabase()
            Dim n As Integer
            For n = 0 To 23
                AddNewTimeSlot(SelectedDay, DateAdd(DateInterval.Hour, n, Date.MinValue), 0)
            Next n

            ' Only the last reload passes True, so the overlay stays up until the seventh day has
            ' been redrawn.
            If Day <> 7 Then
                LoadDay(SelectedDay, False)
            Else
                LoadDay(SelectedDay, True)
            End If
        Next

        SelectedDay = OldDay

    End Sub

    ''' <summary>
    ''' Two-hourly version for the whole week. The loop runs 0 To 22 Step 2, the same 12 hours as
    ''' the single-day form.
    ''' </summary>
    Private Sub cmdSplitHour2_Copy_ButtonClicked(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles cmdSplitHour2_Copy.ButtonClicked

        Dim MsgBoxResult As MsgBoxResult = MsgBox("" & vbCrLf & "" & vbCrLf & "" & vbCrLf & "" _
                                                  , MsgBoxStyle.Question Or MsgBoxStyle.YesNo)

        If MsgBoxResult = Windows.MessageBoxResult.No Then Exit Sub

        Dim OldDay As Integer = SelectedDay

        ShowPLEASEWAIT()

        Dim Day As Integer
        For Day = 1 To 7
            SelectedDay = Day
            ClearSelectedDayFromDatabase()
            Dim n As Integer
            For n = 0 To 22 Step 2
                AddNewTimeSlot(SelectedDay, DateAdd(DateInterval.Hour, n, Date.MinValue), 0)
            Next n
            If Day <> 7 Then
                LoadDay(SelectedDay, False)
            Else
                LoadDay(SelectedDay, True)
            End If
        Next

        SelectedDay = OldDay

    End Sub

    ''' <summary>
    ''' Empties every day in turn and then restores the previous selection. No overlay is shown
    ''' here.
    ''' </summary>
    Private Sub cmdClearWeek_ButtonClicked(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles cmdClearWeek.ButtonClicked

        Dim MsgBoxResult As MsgBoxResult = MsgBox("" & vbCrLf & "" _
                                                  , MsgBoxStyle.Question Or MsgBoxStyle.YesNo)

        If MsgBoxResult = Windows.MessageBoxResult.No Then Exit Sub

        Dim OldDay As Integer = SelectedDay

        Dim Day As Integer
        For Day = 1 To 7
            SelectedDay = Day
            ClearSelectedDayFromDatabase()
            LoadDay(SelectedDay, False)
        Next

        SelectedDay = OldDay

    End Sub

    ''' <summary>
    ''' Takes the items of the marked list in their display order, so CopyBuffer holds them sorted
    ''' by ShowTime.
    ''' </summary>
    Private Sub cmdCopyDay_ButtonClicked(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles cmdCopyDay.ButtonClicked

        Dim SelectedListObject As UC_Schedule_List = SelectedDayListObject()

        ' A new Collection replaces any earlier copy rather than adding to it.
        CopyBuffer = New Collection

        For Each curItem As UC_Schedule_List_Item In SelectedListObject.stpLIST.Children
            CopyBuffer.Add(curItem)
            SaveDEBUG("" & curItem.ShowInfo.RecShowInfo.ShowName)
        Next

        cmdPasteDay.IsEnabled = True
        cmdPasteWholeWeek.IsEnabled = True

    End Sub

    ''' <summary>
    ''' Overwrites the selected day without asking. Each pasted slot keeps the StartTime it was
    ''' loaded with, along with its ShowID.
    ''' </summary>
    Private Sub cmdPasteDay_ButtonClicked(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles cmdPasteDay.ButtonClicked

        ClearSelectedDayFromDatabase()

        For Each curItem As UC_Schedule_List_Item In CopyBuffer
            AddNewTimeSlot(SelectedDay, curItem.ShowInfo.StartTime, curItem.ShowInfo.RecShowInfo.ShowID)
        Next

        ShowPLEASEWAIT()

        LoadDay(SelectedDay, True)

    End Sub

    ''' <summary>
    ''' Writes the same buffer into all seven days, the source day included, replacing what each day
    ''' held before.
    ''' </summary>
    Private Sub cmdPasteWholeWeek_ButtonClicked(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles cmdPasteWholeWeek.ButtonClicked

        Dim MsgBoxResult As MsgBoxResult = MsgBox("" & vbCrLf & "" & vbCrLf & "" _
                                                  , MsgBoxStyle.Question Or MsgBoxStyle.YesNo)

        If MsgBoxResult = Windows.MessageBoxResult.No Then Exit Sub

        Dim OldDay As Integer = SelectedDay

        ShowPLEASEWAIT()

        Dim Day As Integer
        For Day = 1 To 7
            SelectedDay = Day
            ClearSelectedDayFromDatabase()
            For Each curItem As UC_Schedule_List_Item In CopyBuffer
                AddNewTimeSlot(SelectedDay, curItem.ShowInfo.StartTime, curItem.ShowInfo.RecShowInfo.ShowID)
            Next
            If Day <> 7 Then
                LoadDay(SelectedDay, False)
            Else
                LoadDay(SelectedDay, True)
            End If
        Next

        SelectedDay = OldDay

    End Sub

End Class
