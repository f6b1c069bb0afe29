' A list row that shows one show's name and details and turns its edit and delete button clicks
' into events carrying that show's ID. Setting Show refreshes the labels at once.
Imports System.Windows.Controls
Imports SpyCorder2.class_Enumerations

Partial Public NotInheritable Class UC_ShowsListItem
    Inherits UserControl

    Public Event DeleteClicked(ShowID As Integer)
    Public Event EditClicked(ShowID As Integer)

    Private m_show As ShowInfo

    Public Property Show As ShowInfo
        Get
            Return m_show
        End Get
        Set(value As ShowInfo)
            m_show = value
            ' Each assignment redraws the labels, so swapping in a different show updates the row
            ' straight away.
            UpdateVisuals()
        End Set
    End Property

    Private Sub cmdEdit_ButtonClicked(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles cmdEdit.ButtonClicked
        ' The listener gets only the ID, not the ShowInfo object.
        RaiseEvent EditClicked(m_show.ShowID)
    End Sub

    Private Sub cmdDelete_ButtonClicked(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles cmdDelete.ButtonClicked
        RaiseEvent DeleteClicked(m_show.ShowID)
    End Sub

    Private Sub UpdateVisuals()
        lblTitle.Text = m_show.ShowName
        lblDetails.Text = m_show.ShowDetails
    End Sub

End Class
