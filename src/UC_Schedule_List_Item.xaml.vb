Partial Public NotInheritable Class UC_Schedule_List_Item

    ''' <summary>
    ''' Both events carry the slot's day and its Schedule row key, so the listener can find the row
    ''' itself.
    ''' </summary>
    Public Event EditClicked(ByVal Day As Integer, ByVal DatabaseID As Long)
    Public Event DeleteClicked(ByVal Day As Integer, ByVal DatabaseID As Long)

    Private m_ShowInfo As ScheduleSlot

    Public Property ShowInfo As ScheduleSlot
        Get
            Return m_ShowInfo
        End Get
        Set(value As ScheduleSlot)
            ' The labels read value's fields at once, so the value and its RecShowInfo must not be
            ' Nothing.
            m_ShowInfo = value
            ' Only hour and minute are shown, and the date part of StartTime is ignored.
            lblTime.Text = Format(value.StartTime, "HH:mm")
            ' VB string comparison treats Nothing like an empty string, so a slot with a missing
            ' or empty show name shows the prompt text.
            lblShow.Text = If(value.RecShowInfo.ShowName = "", String_PLEASE_CHOOSE, value.RecShowInfo.ShowName)
        End Set
    End Property

    Private Sub cmdEdit_ButtonClicked(sender As Object, e As MouseButtonEventArgs) Handles cmdEdit.ButtonClicked
        RaiseEvent EditClicked(m_ShowInfo.ShowDay, m_ShowInfo.DatabaseID)
    End Sub

    Private Sub cmdDelete_ButtonClicked(sender As Object, e As MouseButtonEventArgs) Handles cmdDelete.ButtonClicked
        RaiseEvent DeleteClicked(m_ShowInfo.ShowDay, m_ShowInfo.DatabaseID)
    End Sub

End Class
