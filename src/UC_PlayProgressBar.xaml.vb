' Redraws the bar from the shared fields and turns a click into a position.
Partial Public NotInheritable Class UC_PlayProgressBar

    Private Sub UpdateVisuals() Handles Me.SizeChanged
        If m_recBarColor Is Nothing Then m_recBarColor = recProgress.Fill
        ' For example, a width of 200, a value of 30 and a maximum of 120 give a bar 50 wide. A
        ' maximum of 0 draws an empty bar.
        recProgress.Width = If(m_Maximum = 0, 0, ActualWidth * m_Value / m_Maximum)
        recProgress.Fill = If(m_OutPoint > 0 AndAlso m_Value >= m_OutPoint, m_EndWarning, m_recBarColor)
        lblInOut.Text = m_InPoint & " - " & m_OutPoint
    End Sub

    Private Sub UC_PlayProgressBar_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseLeftButtonUp
        ' A click at X 50 on a bar 200 wide with a maximum of 120 reports 30.
        RaiseEvent NewValueClicked(CLng(m_Maximum * e.GetPosition(Me).X / ActualWidth))
    End Sub

End Class
