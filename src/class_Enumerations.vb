Public Class class_Enumerations

    Public Enum TileMode
        Small
        Reset
        Copy
        Paste
    End Enum

    ' One show of the shows database (table Shows).
    Public Class ShowInfo
        Public ShowID As Integer
        Public ShowName As String
        Public ShowDetails As String
    End Class

    ' One row of table Schedule.
    Public Class ScheduleSlot
        Public DatabaseID As Long
        Public ShowDay As Integer
        Public StartTime As Date
        Public RecShowInfo As ShowInfo
    End Class

End Class
