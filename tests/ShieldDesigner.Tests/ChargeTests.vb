Imports System.Windows
Imports System.Windows.Controls
Imports Xunit
Imports ShieldDesigner

' J8 honourable ordinaries, J9 sub-ordinaries at positions, J10 paging the charge popup, J11 delete.
Public Class ChargeTests

    ''' <summary>Charge group thumbnail ("1" crosses, "2" roundels), the named sample, then the position thumbnail.</summary>
    Private Shared Sub AddSubOrdinary(ByVal d As Designer, ByVal group As String, ByVal sample As String, ByVal position As Integer)
        ' Each click is raised in turn: the group thumbnail shows that group's samples, the sample
        ' is found by its label, and the position is picked by its index among Icon2Area's
        ' children, so position must be below the count of thumbnails offered.
        d.ClickTagged("ChargeOptions", group)
        d.Labelled("IconArea", sample).RaiseMouseLeftButtonUp()
        d.Find(Of Canvas)("Icon2Area").Children(position).RaiseMouseLeftButtonUp()
    End Sub

    Private Shared Function Title(ByVal d As Designer) As String
        Return d.Find(Of TextBlock)("PopupTitle").Text
    End Function

    <Fact>
    Public Sub TheChargeToolPutsOnOneOrdinaryAndTidiesTheCharges()
        ' The saved shield already holds a roundel group, blazoned as three bezants, and placing
        ' the bend must clear it, since the next blazon names the bend alone.
        Dim d As New Designer("5", Saved.ShieldXml(0, Saved.SubOrdinary(Charge.SubOrdinaries.Roundel, 2, 5)))
        Assert.Equal("A shield azure three bezants", d.Blazon)
        d.ClickTool("AddOrdinary")
        Assert.Equal(Visibility.Visible, d.Find(Of Canvas)("Popup1").Visibility)
        Assert.Equal("Add a Charge / Honourable Ordinary", Title(d))
        ' Hovering the bend thumbnail is enough to fill PopupItemDetails, before any click.
        d.Tagged("IconArea", Charge.HonourableOrdinaries.Bend).RaiseMouseEnter()
        Assert.StartsWith("The Bend:", d.Find(Of TextBlock)("PopupItemDetails").Text)
        d.ClickTagged("IconArea", Charge.HonourableOrdinaries.Bend)
        Assert.Equal("A shield azure a bend gules", d.Blazon)
        Assert.Equal(Visibility.Collapsed, d.Find(Of Canvas)("Popup1").Visibility)

        ' A second ordinary replaces the first rather than joining it: the blazon names the fess
        ' only.
        d.ClickTool("AddOrdinary")
        d.ClickTagged("IconArea", Charge.HonourableOrdinaries.Fess)
        Assert.Equal("A shield azure a fess gules", d.Blazon)
    End Sub

    <Fact>
    Public Sub ARoundelIsDrawnAtEachPositionOfItsGroup()
        Dim d As New Designer("5")
        d.ClickTagged("ChargeOptions", "2")
        Assert.Equal("Add a Charge / Sub-ordinary / Roundels", Title(d))
        d.Labelled("IconArea", "Bezant").RaiseMouseLeftButtonUp()
        Assert.Equal(Visibility.Visible, d.Find(Of Canvas)("Popup2").Visibility)
        ' The roundel group offers three positions; choosing index 1 gives three bezants, three
        ' shield items and a closed positions popup.
        Assert.Equal(3, d.Find(Of Canvas)("Icon2Area").Children.Count)
        d.Find(Of Canvas)("Icon2Area").Children(1).RaiseMouseLeftButtonUp()
        Assert.Equal("A shield azure three bezants", d.Blazon)
        Assert.Equal(3, d.ShieldItems(True, 0).Count)
        Assert.Equal(Visibility.Collapsed, d.Find(Of Canvas)("Popup2").Visibility)
    End Sub

    <Fact>
    Public Sub PositionsOfferedFollowTheOrdinaryAndChargesLieOnIt()
        Dim d As New Designer("5", Saved.ShieldXml(0, Saved.Ordinary(Charge.HonourableOrdinaries.Bend, 1)))
        d.ClickTagged("ChargeOptions", "1")
        d.Labelled("IconArea", "Formy").RaiseMouseLeftButtonUp()
        ' With a bend present only two positions are offered, and index 0 places three crosses on
        ' the bend, which the blazon shows as on a bend gules.
        Assert.Equal(2, d.Find(Of Canvas)("Icon2Area").Children.Count)
        d.Find(Of Canvas)("Icon2Area").Children(0).RaiseMouseLeftButtonUp()
        Assert.Equal("A shield azure on a bend gules three crosses formy argent", d.Blazon)
    End Sub

    <Fact>
    Public Sub SemyChargesAreBlazonedFirst()
        Dim d As New Designer("5")
        AddSubOrdinary(d, "1", "Maltese", 2)
        ' Crosses at position 2 are blazoned as a semy, set right after the field tincture with a
        ' comma.
        Assert.Equal("A shield azure, semy of maltese cross argent", d.Blazon)
    End Sub

    <Fact>
    Public Sub ANewSubOrdinaryRemovesThoseItOverlaps()
        Dim d As New Designer("5")
        AddSubOrdinary(d, "2", "Bezant", 1)
        ' The cross at position 0 overlaps the bezants placed at position 1, so the blazon keeps
        ' the cross alone.
        AddSubOrdinary(d, "1", "Greek", 0)
        Assert.Equal("A shield azure a greek cross argent", d.Blazon)
    End Sub

    <Fact>
    Public Sub ClosingThePositionsPopupAddsNothing()
        Dim d As New Designer("5")
        d.ClickTagged("ChargeOptions", "2")
        d.Labelled("IconArea", "Bezant").RaiseMouseLeftButtonUp()
        d.Click("ClosePopup2")
        Assert.Equal(Visibility.Collapsed, d.Find(Of Canvas)("Popup2").Visibility)
        ' Blazons holds a single entry, the bare field, so closing added no charge; the test then
        ' goes on to a click on DivisionLineSelect and expects DivLineGrid's Canvas.Top to read
        ' 20.
        Assert.Equal({"A shield azure"}, d.Blazons)
        d.Click("DivisionLineSelect")
        Assert.Equal(20.0, Canvas.GetTop(d.Find(Of Grid)("DivLineGrid")))
    End Sub

    <Fact>
    Public Sub ChangingTheDivisionTidiesChargesThatNoLongerFit()
        ' Two bezants fit the per pale field; after switching to per fess the blazon drops them.
        Dim d As New Designer("5", Saved.ShieldXml(Shield.FieldDivisions.PerPale, Saved.SubOrdinary(Charge.SubOrdinaries.Roundel, 19, 5)))
        Assert.Equal("A shield per pale azure and purpure two bezants", d.Blazon)
        d.ClickTool("AddFieldDivision")
        d.ClickTagged("IconArea", Shield.FieldDivisions.PerFess)
        Assert.Equal("A shield per fess azure and purpure", d.Blazon)
    End Sub

    <Fact>
    Public Sub MorePagesTheChargePopupInOrder()
        Dim d As New Designer("5")
        d.ClickTool("AddOrdinary")
        ' Each MoreOrdinaries click moves to the next page, and the third wraps back to the
        ' honourable ordinaries.
        d.Click("MoreOrdinaries")
        Assert.Equal("Add a Charge / Sub-ordinary / Crosses", Title(d))
        d.Click("MoreOrdinaries")
        Assert.Equal("Add a Charge / Sub-ordinary / Roundels", Title(d))
        d.Click("MoreOrdinaries")
        Assert.Equal("Add a Charge / Honourable Ordinary", Title(d))
    End Sub

    <Fact>
    Public Sub PartyModeSkipsTheRoundels()
        ' Built with "3", the designer pages from crosses straight back to the ordinaries, leaving
        ' the roundels out.
        Dim d As New Designer("3")
        d.ClickTagged("ChargeOptions", "0")
        d.Click("MoreOrdinaries")
        Assert.Equal("Add a Charge / Sub-ordinary / Crosses", Title(d))
        d.Click("MoreOrdinaries")
        Assert.Equal("Add a Charge / Honourable Ordinary", Title(d))
    End Sub

    <Fact>
    Public Sub AChargeStepsBehindAmongChargesOfItsOwnParent()
        Dim s As New Shield()
        Dim first As Integer = s.AddHonourableOrdinary(Charge.HonourableOrdinaries.Bend, 0)
        s.GetCharge(s.AddHonourableOrdinary(Charge.HonourableOrdinaries.Fess, 0)).Deleted = True
        Dim last As Integer = s.AddHonourableOrdinary(Charge.HonourableOrdinaries.Pale, 0)
        s.AddSubOrdinary(Charge.SubOrdinaries.Roundel, 5, 1)
        Dim other As Integer = s.AddSubOrdinary(Charge.SubOrdinaries.Roundel, 6, 1)
        Dim found As Integer
        ' The fess is marked deleted, and the search from 0, 0 is expected to yield the pale, the
        ' last ordinary added.
        Assert.True(s.FindNextZOrderCharge(0, 0, found))
        Assert.Equal(last, found)

        ' After the pale steps behind, its zOrder is 0 and the bend's goes to 2, while the roundel
        ' added last sits at 1.
        s.MoveChargeBehind(last)
        Assert.Equal({0, 2, 1}, {s.GetCharge(last).zOrder, s.GetCharge(first).zOrder, s.GetCharge(other).zOrder})
    End Sub

    <Fact>
    Public Sub TheDeleteToolTakesTheSelectedChargeOff()
        Dim d As New Designer("5", Saved.ShieldXml(0, Saved.Ordinary(Charge.HonourableOrdinaries.Bend, 1)))
        ' The saved bend makes a charge the top item; clicking the first shield item picks it for
        ' DeleteSelected, which then hides itself once the charge is gone.
        Assert.True(d.TopIsCharge())
        d.ShieldItems(True, 0).First().RaiseMouseLeftButtonUp()
        d.ClickTool("DeleteSelected")
        Assert.Equal("A shield azure", d.Blazon)
        Assert.False(d.TopIsCharge())
        Assert.Equal(Visibility.Collapsed, d.Find(Of Canvas)("DeleteSelected").Visibility)
    End Sub

End Class
