' Holds the state of a playback progress bar: a maximum, a current position, in and out points
' (all Long), and a normal and a warning brush. Setting Maximum or CurrentValue redraws the bar
' through UpdateVisuals, which also runs on resize. InPoint, OutPoint and EndWarning only store
' their value, so their effect shows at the next redraw. A click does not move the bar itself; it
' is reported through NewValueClicked for the host to act on.
Partial Public NotInheritable Class UC_PlayProgressBar
    Inherits System.Windows.Controls.UserControl

#Region " Constructor "
    Private Sub UC_PlayProgressBar_Initialized(sender As Object, e As System.EventArgs)


    End Sub

#End Region

#Region " Events "
    ''' <summary>
    ''' Carries the position under the click, scaled to the 0..Maximum range.
    ''' </summary>
    Public Event NewValueClicked(ByVal NewValue As Long)
#End Region

#Region " Variables "
    Private m_Maximum As Long
    Private m_Value As Long
    Private m_InPoint As Long
    Private m_OutPoint As Long
    Private m_recBarColor As System.Windows.Media.Brush
    Private m_EndWarning As System.Windows.Media.Brush


#End Region

#Region " Properties "
    Public Property Maximum() As Long
        Get
            Return m_Maximum
        End Get
        Set(value As Long)
            ' An unchanged value skips the redraw. CurrentValue, InPoint and OutPoint are not
            ' clamped again when Maximum shrinks.
            If m_Maximum = value Then Exit Property
            m_Maximum = value
            UpdateVisuals()
        End Set
    End Property
    Public Property CurrentValue() As Long
        Get
            Return m_Value
        End Get
        Set(value As Long)
            ' Clamps to 0..Maximum before storing, so the bar is never wider than the control.
            ' Each out-of-range value also calls SaveDEBUG.
            If value < 0 Then
                value = 0
                SaveDEBUG("")
            End If
            If value > m_Maximum Then
                value = m_Maximum
                SaveDEBUG("")
            End If
            m_Value = value
            UpdateVisuals()
        End Set
    End Property
    Public Property InPoint() As Long
        Get
            Return m_InPoint
        End Get
        Set(ByVal value As Long)
            ' Uses the same clamp as CurrentValue but does not redraw, so the label and the
            ' warning colour update at the next UpdateVisuals.
            If value > m_Maximum Then value = Maximum
            If value < 0 Then value = 0
            m_InPoint = value
           
        End Set
    End Property
    Public Property OutPoint() As Long
        Get
            Return m_OutPoint
        End Get
        Set(ByVal value As Long)
            If value > m_Maximum Then value = Maximum
            If value < 0 Then value = 0
            m_OutPoint = value
           
        End Set
    End Property
    Public Property InOutVisible() As Boolean
        Get
            Return Me.grdInOut.Visibility = System.Windows.Visibility.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.grdInOut.Visibility = If(value, System.Windows.Visibility.Visible, System.Windows.Visibility.Collapsed)
        End Set
    End Property
    Public Property recBarColor() As System.Windows.Media.Brush
        Get
            ' Returns the live Fill, which can be the EndWarning brush while the position is past
            ' the out point.
            Return recProgress.Fill
        End Get
        Set(ByVal value As System.Windows.Media.Brush)
            recProgress.Fill = value
            m_recBarColor = value
        End Set
    End Property
    Public Property EndWarning() As System.Windows.Media.Brush
        Get
            Return m_EndWarning
        End Get
        Set(ByVal value As System.Windows.Media.Brush)
            m_EndWarning = value
        End Set
    End Property
#End Region

End Class
