Imports System.Windows
Imports System.Windows.Controls
Imports Xunit
Imports ShieldDesigner

' J5 the division of the field, J6 the partition line.
Public Class DivisionTests

    ''' <summary>
    ''' Counts only the IconArea children whose Tag is a Shield.FieldDivisions value, so labels or
    ''' other shapes the page puts in the same canvas do not change the number of divisions a mode
    ''' offers.
    ''' </summary>
    Private Shared Function Divisions(ByVal d As Designer) As Integer
        Return d.Find(Of Canvas)("IconArea").Children.Cast(Of UIElement)().Count(Function(c) TypeOf CType(c, FrameworkElement).Tag Is Shield.FieldDivisions)
    End Function

    <Fact>
    Public Sub TheDivisionToolSetsTheDivision()
        ' Mode "2" offers 8 division icons; the second designer in mode "3" below offers 12, so
        ' the number of icons depends on the mode passed at start.
        Dim d As New Designer("2")
        d.ClickTool("AddFieldDivision")
        Assert.Equal(Visibility.Visible, d.Find(Of Canvas)("Popup1").Visibility)
        Assert.Equal(8, Divisions(d))

        ' Hovering fills PopupItemDetails before anything is chosen; only the click then applies
        ' the division, sends the new blazon and collapses Popup1.
        d.Tagged("IconArea", Shield.FieldDivisions.PerBend).RaiseMouseEnter()
        Assert.StartsWith("Per Bend:", d.Find(Of TextBlock)("PopupItemDetails").Text)
        d.ClickTagged("IconArea", Shield.FieldDivisions.PerBend)
        Assert.Equal("A shield per bend azure and purpure", d.Blazon)
        Assert.Equal(Visibility.Collapsed, d.Find(Of Canvas)("Popup1").Visibility)

        ' Each Designer rewires the page callbacks and wipes the saved shield, so this second
        ' start begins from the fresh-store default again.
        Dim full As New Designer("3")
        full.ClickTool("AddFieldDivision")
        Assert.Equal(12, Divisions(full))
    End Sub

    <Fact>
    Public Sub ClosingThePopupLeavesTheShieldAndFreesTheTools()
        Dim d As New Designer("5")
        d.ClickTool("AddFieldDivision")
        ' While the division popup is open, DivisionLineSelect leaves DivLineGrid at top 460,
        ' behind the other panels; after the popup closes, the same click brings it forward to 20.
        d.Click("DivisionLineSelect")
        Assert.Equal(460.0, Canvas.GetTop(d.Find(Of Grid)("DivLineGrid")))
        d.Click("ClosePopup1")
        Assert.Equal(Visibility.Collapsed, d.Find(Of Canvas)("Popup1").Visibility)
        Assert.Equal("A shield azure", d.Blazon)
        d.Click("DivisionLineSelect")
        Assert.Equal(20.0, Canvas.GetTop(d.Find(Of Grid)("DivLineGrid")))
    End Sub

    <Fact>
    Public Sub ALineSampleNamesThePartitionLine()
        ' Per pale is one of the two divisions that offer partition lines, so the samples appear;
        ' 9 of DivisionLinesArea's children are tagged with a Shield.LineTypes value.
        Dim d As New Designer("5", Saved.ShieldXml(Shield.FieldDivisions.PerPale))
        Dim samples As Integer = d.Find(Of Canvas)("DivisionLinesArea").Children.Cast(Of UIElement)().Count(Function(c) TypeOf CType(c, FrameworkElement).Tag Is Shield.LineTypes)
        Assert.Equal(9, samples)
        d.ClickTagged("DivisionLinesArea", Shield.LineTypes.Embattled)
        Assert.Equal("A shield per pale embattled azure and purpure", d.Blazon)
    End Sub

    <Fact>
    Public Sub EachPartitionLineEndsAtTheCornerOfItsPart()
        ' Tries five line types on each of per pale and per fess, checking how each one clips
        ' field part 1.
        For Each division As Shield.FieldDivisions In {Shield.FieldDivisions.PerPale, Shield.FieldDivisions.PerFess}
            Dim d As New Designer("5", Saved.ShieldXml(division))
            For Each line As Shield.LineTypes In {Shield.LineTypes.Embattled, Shield.LineTypes.Dovetailed, Shield.LineTypes.Indented, Shield.LineTypes.Engrailed, Shield.LineTypes.Ragully}
                d.ClickTagged("DivisionLinesArea", line)
                ' Last() is the newest shape for field part 1, because each redraw adds its shapes
                ' over the earlier ones.
                Dim part As Shapes.Rectangle = CType(d.ShieldItems(False, 1).Last(), Shapes.Rectangle)
                ' Curved lines end their segments with an ArcSegment and straight ones with a
                ' LineSegment; a segment of any other type would make the cast throw and fail the
                ' test.
                Dim points = CType(part.Clip, Media.PathGeometry).Figures.Single().Segments.Select(Function(s) If(TypeOf s Is Media.ArcSegment, CType(s, Media.ArcSegment).Point, CType(s, Media.LineSegment).Point))
                ' Within the part, give or take the depth of the line's pattern.
                Assert.All(points, Sub(p) Assert.InRange(p.X, -40.0, part.Width + 40.0))
                ' The 40-unit margin allows for how deep the pattern runs, so a part 200 wide
                ' accepts X from -40 to 240.
                Assert.All(points, Sub(p) Assert.InRange(p.Y, -40.0, part.Height + 40.0))
            Next
        Next
    End Sub

    <Fact>
    Public Sub OtherDivisionsShowTheNoteInsteadOfLines()
        Dim d As New Designer("5", Saved.ShieldXml(Shield.FieldDivisions.PerBend))
        ' For per bend, DivisionLinesArea holds exactly one child, a TextBlock note, and no line
        ' samples.
        Dim note As TextBlock = Assert.IsType(Of TextBlock)(Assert.Single(d.Find(Of Canvas)("DivisionLinesArea").Children))
        Assert.StartsWith("Partition lines are currently only available for per pale and per fess", note.Text)
    End Sub

End Class
