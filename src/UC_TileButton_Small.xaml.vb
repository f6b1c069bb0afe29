Partial Public NotInheritable Class UC_TileButton_Small

    ''' <summary>
    ''' Passes on the original mouse event, so listeners see the same arguments as the tile
    ''' received.
    ''' </summary>
    Public Event ButtonClicked(ByVal sender As Object, ByVal e As MouseButtonEventArgs)

    Private m_Mode As class_Enumerations.TileMode

    Public Property Text As String
        Get
            Return lblText.Text
        End Get
        Set(value As String)
            lblText.Text = value
        End Set
    End Property

    Public Property Mode As class_Enumerations.TileMode
        Get
            Return m_Mode
        End Get
        Set(value As class_Enumerations.TileMode)
            ' Until Mode is assigned, m_Mode holds Small, the enum's zero value, and this code has
            ' set no background.
            m_Mode = value
            ' Each mode gets its own colour. Small and any value outside the enum fall to Case
            ' Else and get slate gray.
            Select Case value
                Case class_Enumerations.TileMode.Reset
                    Background = Brushes.Firebrick
                Case class_Enumerations.TileMode.Copy
                    Background = Brushes.SteelBlue
                Case class_Enumerations.TileMode.Paste
                    Background = Brushes.SeaGreen
                Case Else
                    Background = Brushes.SlateGray
            End Select
        End Set
    End Property

    Private Sub UC_TileButton_Small_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseLeftButtonUp
        ' Marking the event handled stops it bubbling to MouseLeftButtonUp handlers of the
        ' controls around the tile, so a click on it does not also count as a click on its parent
        ' row.
        e.Handled = True
        RaiseEvent ButtonClicked(Me, e)
    End Sub

End Class
