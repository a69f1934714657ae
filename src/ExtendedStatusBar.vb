''' <summary>
''' A status bar that shows a progress bar over the panel whose index is set in setProgressBar.
''' The search and result windows write their texts to panel 0 and their progress to the bar.
''' </summary>
Public Class ExtendedStatusBar
    Inherits StatusBar

    Public progressBar As New ExtendedProgressBar
    Private progressPanelIndex As Integer = -1

    Public Property setProgressBar() As Integer
        Get
            Return progressPanelIndex
        End Get
        Set(ByVal value As Integer)
            progressPanelIndex = value
            Me.Controls.Add(progressBar)
            PlaceProgressBar()
        End Set
    End Property

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        PlaceProgressBar()
    End Sub

    ' Keeps the bar over its panel, which lies right of the panels before it.
    Private Sub PlaceProgressBar()
        If progressPanelIndex < 0 Or progressPanelIndex >= Panels.Count Then Exit Sub
        Dim left As Integer = 0
        For i As Integer = 0 To progressPanelIndex - 1
            left = left + Panels(i).Width
        Next
        progressBar.SetBounds(left + 2, 2, Panels(progressPanelIndex).Width - 4, Me.Height - 4)
    End Sub

End Class

''' <summary>
''' A progress bar drawn in BarColor1, so each pass of the search shows its own colour.
''' </summary>
Public Class ExtendedProgressBar
    Inherits Control

    Public Minimum As Integer = 0
    Public Maximum As Integer = 100
    Public BorderStyle As BorderStyle = BorderStyle.Fixed3D
    Private barValue As Integer
    Private barColor As Color = SystemColors.Highlight

    Public Property Value() As Integer
        Get
            Return barValue
        End Get
        Set(ByVal value As Integer)
            barValue = value
            Me.Invalidate()
        End Set
    End Property

    Public Property BarColor1() As Color
        Get
            Return barColor
        End Get
        Set(ByVal value As Color)
            barColor = value
            Me.Invalidate()
        End Set
    End Property

    ' One step a call: the checksum pass calls it once per file, with Maximum = number of files.
    Public Sub PerformStep()
        If barValue < Maximum Then Value = barValue + 1
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If Maximum > Minimum Then
            Dim barWidth As Integer = CInt(Me.Width * (barValue - Minimum) / (Maximum - Minimum))
            Using barBrush As New SolidBrush(barColor)
                e.Graphics.FillRectangle(barBrush, 0, 0, barWidth, Me.Height)
            End Using
        End If
        If BorderStyle <> BorderStyle.None Then
            ControlPaint.DrawBorder3D(e.Graphics, Me.ClientRectangle)
        End If
    End Sub

End Class
