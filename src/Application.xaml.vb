''' <summary>
''' Opens the cache database before anything else, then shows an initialized UC_Schedule as the
''' content of a 1024 by 768 window.
''' </summary>
Class Application

    Private Sub Application_Startup(ByVal sender As Object, ByVal e As StartupEventArgs) Handles Me.Startup
        OpenCache()
        Dim Schedule As New UC_Schedule
        Schedule.InitializeSchedule()
        Dim ScheduleWindow As New Window With {.Title = "SpyCorder2", .Content = Schedule, .Width = 1024, .Height = 768}
        ScheduleWindow.Show()
    End Sub

End Class
