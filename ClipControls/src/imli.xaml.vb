' A chat-style message bubble: text in a TextBlock, drawn over a path outline that has a small
' pointer on the left or right side. isLeft chooses the side, aligns the text, shows either
' manager or user, and rebuilds the outline. Whenever the text block changes size,
' textBlock_SizeChanged resizes the control, stores the size in prevSize and redraws the outline
' through PF, so the bubble follows the text. prevSize is the shared state that lets isLeft redraw
' at the last measured size, and the grid's width caps the text width so long messages wrap.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Animation

Public Class IMli

    ''' <summary>
    ''' 设置左右对齐
    ''' </summary>
    Private _isLeft As Boolean = True


    Public Property isLeft As Boolean
        Get
            Return _isLeft
        End Get
        Set(ByVal value As Boolean)
            _isLeft = value
            ' Both sides use the same white fill, so they differ only in alignment, in which of
            ' manager and user is visible, and in the pointer side.
            If value = True Then
                textBlock.HorizontalAlignment = System.Windows.HorizontalAlignment.Left
                PathBG.Fill = New System.Windows.Media.SolidColorBrush(
                    System.Windows.Media.Color.FromRgb(255, 255, 255))

                manager.Visibility = Windows.Visibility.Visible
                user.Visibility = Windows.Visibility.Hidden

            Else
                textBlock.HorizontalAlignment = System.Windows.HorizontalAlignment.Right
                PathBG.Fill = New System.Windows.Media.SolidColorBrush(
                    System.Windows.Media.Color.FromRgb(255, 255, 255))
                user.Visibility = Windows.Visibility.Visible
                manager.Visibility = Windows.Visibility.Hidden

            End If
            ' Uses the last measured text size, so switching sides redraws the outline at its
            ' current size instead of a default one.
            pathboxD.Figures = New System.Windows.Media.PathFigureCollection From {PF(value, prevSize.Width, prevSize.Height)}
        End Set
    End Property

    Public Property Text As String
        Get
            Return textBlock.Text
        End Get
        Set(ByVal value As String)
            textBlock.Text = value
        End Set
    End Property
    Private prevSize As System.Windows.Size
    Sub New()
        ' Gives isLeft a 100 by 50 size to draw with before the text block has been measured for
        ' the first time.
        prevSize = New System.Windows.Size(100, 50)
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub


    Private Sub Grid_SizeChanged(sender As Object, e As System.Windows.SizeChangedEventArgs)
        ' Keeps the text 30 units narrower than the grid so that it wraps before the edge. A
        ' 400-wide grid gives a MaxWidth of 370.
        Me.textBlock.MaxWidth = e.NewSize.Width - 30
    End Sub
    ''' <summary>
    ''' Builds the outline as a rounded rectangle with a 5-unit triangular pointer at mid-height.
    ''' When m is True the pointer tip is at x = 0 and the body spans x = 5 to w. When False, it is
    ''' mirrored so the tip is at x = w. Corners are cut 3 units each way and joined by clockwise
    ''' arcs. Callers pass Double sizes, which VB rounds into the Integer parameters.
    ''' </summary>
    Private Function PF(ByVal m As Boolean, ByVal w As Integer, ByVal h As Integer) As PathFigure

        Dim myFig = New PathFigure
        Dim width As Integer = w
        Dim height As Integer = h
        Dim black As Integer = 5 '小黑块
        Dim skir As Integer = 3 '边角弧度
        Dim namePoint As Point = New Point(0, height / 2)
        Dim nextPoint As Point = namePoint
        Dim myPath = New PathSegmentCollection

        ' For w 100 and h 50 the outline runs (0,25), (5,20), (5,3), an arc to (8,0), (97,0), an
        ' arc to (100,3), (100,47), an arc to (97,50), (8,50), an arc to (5,47), (5,30), and then
        ' back to (0,25).
        If m = True Then
            myFig.StartPoint = namePoint 'Figure起始点
            ''小黑块
            nextPoint = New Point(black, height / 2 - black) '小黑块上边
            myPath.Add(New System.Windows.Media.LineSegment With {.Point = nextPoint})

            nextPoint = New Point(black, skir)
            myPath.Add(New System.Windows.Media.LineSegment With {.Point = nextPoint})

            nextPoint = New Point(black + skir, 0)
            myPath.Add(New System.Windows.Media.ArcSegment With {
                       .Point = nextPoint, .Size = New Size(5, 5),
                       .RotationAngle = 45, .IsLargeArc = False,
                       .SweepDirection = SweepDirection.Clockwise})

            nextPoint = New Point(width - skir, 0)
            myPath.Add(New System.Windows.Media.LineSegment With {.Point = nextPoint})

            nextPoint = New Point(width, skir)
            myPath.Add(New System.Windows.Media.ArcSegment With {
                       .Point = nextPoint, .Size = New Size(5, 5),
                       .RotationAngle = 45, .IsLargeArc = False,
                       .SweepDirection = SweepDirection.Clockwise})

            nextPoint = New Point(width, height - skir)
            myPath.Add(New System.Windows.Media.LineSegment With {.Point = nextPoint})


            nextPoint = New Point(width - skir, height)
            myPath.Add(New System.Windows.Media.ArcSegment With {
                       .Point = nextPoint, .Size = New Size(5, 5),
                       .RotationAngle = 45, .IsLargeArc = False,
                       .SweepDirection = SweepDirection.Clockwise})
            nextPoint = New Point(black + skir, height)
            myPath.Add(New System.Windows.Media.LineSegment With {.Point = nextPoint})

            nextPoint = New Point(black, height - skir)
            myPath.Add(New System.Windows.Media.ArcSegment With {
                       .Point = nextPoint, .Size = New Size(5, 5),
                       .RotationAngle = 45, .IsLargeArc = False,
                       .SweepDirection = SweepDirection.Clockwise})
            nextPoint = New Point(black, height / 2 + black)

            myPath.Add(New System.Windows.Media.LineSegment With {.Point = nextPoint})

            ' IsClosed is not set, so this last line back to the start point is what draws the
            ' final edge of the stroke.
            myPath.Add(New System.Windows.Media.LineSegment With {.Point = namePoint})


        Else
            ' This mirrors the left case. For w 100 and h 50 it starts at the tip (100,25), runs
            ' down the right side at x = 95, round the bottom and left, along the top back to
            ' (95,20), and then returns to the tip.
            namePoint = New Point(width, height / 2)
            nextPoint = namePoint

            myFig.StartPoint = namePoint 'Figure起始点

            nextPoint = New Point(width - black, height / 2 + black)
            myPath.Add(New System.Windows.Media.LineSegment With {.Point = nextPoint})

            nextPoint = New Point(width - black, height - skir)
            myPath.Add(New System.Windows.Media.LineSegment With {.Point = nextPoint})

            nextPoint = New Point(width - black - skir, height)
            myPath.Add(New System.Windows.Media.ArcSegment With {
                .Point = nextPoint, .Size = New Size(5, 5),
                .RotationAngle = 45, .IsLargeArc = False,
                .SweepDirection = SweepDirection.Clockwise})

            nextPoint = New Point(skir, height)
            myPath.Add(New System.Windows.Media.LineSegment With {.Point = nextPoint})

            nextPoint = New Point(0, height - skir)
            myPath.Add(New System.Windows.Media.ArcSegment With {
                .Point = nextPoint, .Size = New Size(5, 5),
                .RotationAngle = 45, .IsLargeArc = False,
                .SweepDirection = SweepDirection.Clockwise})

            nextPoint = New Point(0, skir)
            myPath.Add(New System.Windows.Media.LineSegment With {.Point = nextPoint})

            nextPoint = New Point(skir, 0)
            myPath.Add(New System.Windows.Media.ArcSegment With {
            .Point = nextPoint, .Size = New Size(5, 5),
            .RotationAngle = 45, .IsLargeArc = False,
            .SweepDirection = SweepDirection.Clockwise})

            nextPoint = New Point(width - black - skir, 0)
            myPath.Add(New System.Windows.Media.LineSegment With {.Point = nextPoint})

            nextPoint = New Point(width - black, skir)
            myPath.Add(New System.Windows.Media.ArcSegment With {
                .Point = nextPoint, .Size = New Size(5, 5),
                .RotationAngle = 45, .IsLargeArc = False,
                .SweepDirection = SweepDirection.Clockwise})

            nextPoint = New Point(width - black, height / 2 - black)
            myPath.Add(New System.Windows.Media.LineSegment With {.Point = nextPoint})

            myPath.Add(New System.Windows.Media.LineSegment With {.Point = namePoint})

        End If
        myFig.Segments = myPath
        Return myFig
    End Function

    Private Sub textBlock_SizeChanged(sender As System.Object, e As System.Windows.SizeChangedEventArgs)
        ' The control is 42 units taller than the text, so a 36-high text block gives a control
        ' height of 78.
        Me.Height = e.NewSize.Height + 42
        PathBG.RenderSize = New Size(e.NewSize.Width, e.NewSize.Height)
        PathBG.HorizontalAlignment = CType(sender, TextBlock).HorizontalAlignment
        ' Stored so that a later isLeft change redraws at this size. The outline is then rebuilt
        ' to the text block's exact width and height, on the side the text is aligned to.
        prevSize = e.NewSize
        pathboxD.Figures = New System.Windows.Media.PathFigureCollection From {
            PF(_isLeft, e.NewSize.Width, e.NewSize.Height)}
    End Sub

    Private Sub textBlock_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs)

    End Sub

End Class
