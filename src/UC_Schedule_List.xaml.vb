Partial Public NotInheritable Class UC_Schedule_List

    ''' <summary>
    ''' Both events pass only the day index, so a listener acts on the day without needing this
    ''' control.
    ''' </summary>
    Public Event DayClicked(ByVal Day As Integer)
    Public Event AddSlotClicked(ByVal Day As Integer)

    Private m_Index As Integer
    Private m_IsSelected As Boolean

    Public Property Index As Integer
        Get
            Return m_Index
        End Get
        Set(value As Integer)
            m_Index = value
            ' WeekdayName accepts only 1 to 7 and throws ArgumentException for other values, so
            ' Index must be set within that range.
            lblDay.Text = WeekdayName(value)
        End Set
    End Property

    Public Property IsSelected As Boolean
        Get
            Return m_IsSelected
        End Get
        Set(value As Boolean)
            m_IsSelected = value
            ' Selection is shown only through the border's background, and setting it raises no
            ' event.
            brdDay.Background = If(value, Brushes.LightSkyBlue, Brushes.Transparent)
        End Set
    End Property

    ''' <summary>
    ''' Clicks anywhere on the row report the day, except clicks on the add tile.
    ''' </summary>
    Private Sub UC_Schedule_List_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseLeftButtonUp
        RaiseEvent DayClicked(m_Index)
    End Sub

    ''' <summary>
    ''' UC_TileButton_Small marks its mouse-up as handled, so a click on cmdAdd raises only
    ''' AddSlotClicked and never also reaches the MouseLeftButtonUp handler above as DayClicked.
    ''' </summary>
    Private Sub cmdAdd_ButtonClicked(sender As Object, e As MouseButtonEventArgs) Handles cmdAdd.ButtonClicked
        RaiseEvent AddSlotClicked(m_Index)
    End Sub

End Class
