' Builds a WPF PathGeometry from one or more figures. Each figure begins with StartPoint and is
' extended with straight or circular-arc segments. Segment calls add to the most recently started
' figure, so StartPoint must come before them.
Imports System.Windows
Imports System.Windows.Media

Public Class clipPath

    Private PathFigures() As PathFigure
    ''' <summary>
    ''' Each entry is the same collection object assigned to its figure's Segments, so later
    ''' additions change that figure.
    ''' </summary>
    Private PathSegments() As PathSegmentCollection
    Private NumFigures As Integer = 0
    Private CurrentFigure As Integer = 0

    Public Sub StartPoint(ByVal x As Double, ByVal y As Double, Optional ByVal Closed As Boolean = True)
        ' The arrays grow to NumFigures + 1 slots, but the figures occupy 0 to NumFigures - 1.
        ' After the first call NumFigures is 1 and the figure sits at index 0.
        NumFigures += 1
        ReDim Preserve PathFigures(0 To NumFigures)
        ReDim Preserve PathSegments(0 To NumFigures)

        CurrentFigure = NumFigures - 1

        PathFigures(CurrentFigure) = New PathFigure()
        PathSegments(CurrentFigure) = New PathSegmentCollection()

        PathFigures(CurrentFigure).StartPoint = New Point(x, y)
        PathFigures(CurrentFigure).IsClosed = Closed
        PathFigures(CurrentFigure).Segments = PathSegments(CurrentFigure)
        PathSegments(CurrentFigure).Clear()

    End Sub

    Public Sub StartPoint(ByVal p As Point)
        NumFigures += 1
        ReDim Preserve PathFigures(0 To NumFigures)
        ReDim Preserve PathSegments(0 To NumFigures)

        CurrentFigure = NumFigures - 1

        PathFigures(CurrentFigure) = New PathFigure()
        PathSegments(CurrentFigure) = New PathSegmentCollection()

        PathFigures(CurrentFigure).StartPoint = p
        PathFigures(CurrentFigure).IsClosed = True
        PathFigures(CurrentFigure).Segments = PathSegments(CurrentFigure)
        PathSegments(CurrentFigure).Clear()
    End Sub

    Public Sub addLineTo(ByVal x As Double, ByVal y As Double)
        Dim ln As New LineSegment()
        ln.Point = New Point(x, y)
        PathSegments(CurrentFigure).Add(ln)
    End Sub

    Public Sub addLineTo(ByVal p As Point)
        Dim ln As New LineSegment()
        ln.Point = p
        PathSegments(CurrentFigure).Add(ln)
    End Sub

    ''' <summary>
    ''' Both radii equal radius, so the arc is circular. The small arc is used and the sweep stays
    ''' at its default, Counterclockwise. If the endpoints are more than twice the radius apart, WPF
    ''' enlarges the radius so the arc fits.
    ''' </summary>
    Public Sub addArcTo(ByVal x As Double, ByVal y As Double, ByVal radius As Double)
        Dim ln As New ArcSegment()
        ln.Point = New Point(x, y)
        ln.IsLargeArc = False
        ln.Size = New Size(radius, radius)
        PathSegments(CurrentFigure).Add(ln)
    End Sub

    Public Sub addArcTo(ByVal p As Point, ByVal largeArc As Boolean, ByVal radius As Double)
        Dim ln As New ArcSegment()
        ln.Point = p
        ln.IsLargeArc = largeArc
        ln.Size = New Size(radius, radius)
        PathSegments(CurrentFigure).Add(ln)
    End Sub

    Public Sub addArcTo(ByVal p As Point, ByVal sweepDir As SweepDirection, ByVal radius As Double)
        Dim ln As New ArcSegment()
        ln.Point = p
        ln.IsLargeArc = False
        ln.SweepDirection = sweepDir
        ln.Size = New Size(radius, radius)
        PathSegments(CurrentFigure).Add(ln)
    End Sub

    Public Sub addArcTo(ByVal p As Point, ByVal sweepDir As SweepDirection, ByVal radius As Double, ByVal v_bLargeArc As Boolean)
        Dim ln As New ArcSegment()
        ln.Point = p
        ln.IsLargeArc = v_bLargeArc
        ln.SweepDirection = sweepDir
        ln.Size = New Size(radius, radius)
        PathSegments(CurrentFigure).Add(ln)
    End Sub

    ''' <summary>
    ''' The loop stops at NumFigures - 1 and skips the empty trailing slot. With no StartPoint calls
    ''' it returns an empty geometry.
    ''' </summary>
    Public Function getPath() As PathGeometry
        Dim pathFigs As New PathFigureCollection()

        For n As Integer = 0 To NumFigures - 1
            pathFigs.Add(PathFigures(n))
        Next

        Dim pg As New PathGeometry()
        pg.Figures = pathFigs
        ' Under Nonzero, overlapping figures stay filled unless they wind in opposite directions.
        pg.FillRule = FillRule.Nonzero

        Return pg

    End Function

End Class
