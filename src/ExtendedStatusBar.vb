''' <summary>
''' A status bar that shows a progress bar over the panel whose index is set in setProgressBar.
''' The search and result windows write their texts to panel 0 and their progress to the bar,
''' also from their worker threads. As a Windows status bar does, it shows such changes on its
''' own thread: under Mono a control that is repainted from two threads at once fails.
''' </summary>
Public Class ExtendedStatusBar
    Inherits StatusBar

    Public progressBar As New ExtendedProgressBar
    Private progressPanelIndex As Integer = -1
    Private panelList As New PanelCollection(Me)
    Private refreshPosted As Boolean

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

    Public Shadows ReadOnly Property Panels() As PanelCollection
        Get
            Return panelList
        End Get
    End Property

    ' Changes asked for from another thread meanwhile are all shown by one call on the bar's own
    ' thread.
    Public Overrides Sub Refresh()
        If Me.InvokeRequired Then
            If Not refreshPosted Then
                refreshPosted = True
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Refresh))
            End If
        Else
            refreshPosted = False
            For Each panel As PanelText In panelList.texts
                If panel.panel.Text <> panel.Text Then panel.panel.Text = panel.Text
            Next
            MyBase.Refresh()
        End If
    End Sub

    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        PlaceProgressBar()
    End Sub

    ' Keeps the bar over its panel, which lies right of the panels before it.
    Private Sub PlaceProgressBar()
        If progressPanelIndex < 0 Or progressPanelIndex >= MyBase.Panels.Count Then Exit Sub
        Dim left As Integer = 0
        For i As Integer = 0 To progressPanelIndex - 1
            left = left + MyBase.Panels(i).Width
        Next
        progressBar.SetBounds(left + 2, 2, MyBase.Panels(progressPanelIndex).Width - 4, Me.Height - 4)
    End Sub

    ''' <summary>
    ''' The bar's panels as the forms use them: Add, and the Text of each.
    ''' </summary>
    Public Class PanelCollection
        Private owner As ExtendedStatusBar
        Friend texts As New List(Of PanelText)

        Friend Sub New(ByVal owner As ExtendedStatusBar)
            Me.owner = owner
        End Sub

        Public Sub Add(ByVal panel As StatusBarPanel)
            DirectCast(owner, StatusBar).Panels.Add(panel)
            texts.Add(New PanelText(owner, panel))
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As PanelText
            Get
                Return texts(index)
            End Get
        End Property
    End Class

    Public Class PanelText
        Private owner As ExtendedStatusBar
        Friend panel As StatusBarPanel
        Private panelText As String = ""

        Friend Sub New(ByVal owner As ExtendedStatusBar, ByVal panel As StatusBarPanel)
            Me.owner = owner
            Me.panel = panel
        End Sub

        Public Property Text() As String
            Get
                Return panelText
            End Get
            Set(ByVal value As String)
                panelText = value
                owner.Refresh()
            End Set
        End Property
    End Class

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
            Repaint()
        End Set
    End Property

    Public Property BarColor1() As Color
        Get
            Return barColor
        End Get
        Set(ByVal value As Color)
            barColor = value
            Repaint()
        End Set
    End Property

    ' One step a call: the checksum pass calls it once per file, with Maximum = number of files.
    Public Sub PerformStep()
        If barValue < Maximum Then Value = barValue + 1
    End Sub

    ' Painting now is left to the status bar's own thread when called from another.
    Public Shadows Sub Update()
        If Not Me.InvokeRequired Then MyBase.Update()
    End Sub

    ' The status bar repaints the bar with itself, on its own thread.
    Private Sub Repaint()
        If Me.Parent Is Nothing Then
            Me.Invalidate()
        Else
            Me.Parent.Refresh()
        End If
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
