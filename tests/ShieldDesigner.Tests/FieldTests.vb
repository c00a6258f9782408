Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Xunit
Imports ShieldDesigner

' J2 selection, J3 tinctures, J4 chequy and masoned, J7 barry, paly and bendy.
Public Class FieldTests

    <Fact>
    Public Sub SelectingAFieldPartOrAChargeMovesTheOutline()
        ' The shield starts per pale with one sub-ordinary charge, whose blazon reads as three
        ' bezants.
        Dim d As New Designer("5", Saved.ShieldXml(1, Saved.SubOrdinary(17, 2, 5)))
        Assert.Equal("A shield per pale azure and purpure three bezants", d.Blazon)

        ' Selecting charge 0 shows the DeleteSelected tool, puts 3 shapes in SelectionArea and
        ' hides FurArea, so furs are not offered while a charge is selected.
        d.ShieldItems(True, 0).First().RaiseMouseLeftButtonUp()
        Assert.Equal(Visibility.Visible, d.Find(Of Canvas)("DeleteSelected").Visibility)
        Assert.Equal(3, d.Find(Of Canvas)("SelectionArea").Children.Count)
        Assert.Equal(Visibility.Collapsed, d.Find(Of Canvas)("FurArea").Visibility)

        ' Selecting field part 2 hides DeleteSelected, and SelectionArea then holds a single Path
        ' dashed 2 on and 1 off, with furs offered again.
        d.ShieldItems(False, 2).First().RaiseMouseLeftButtonUp()
        Assert.Equal(Visibility.Collapsed, d.Find(Of Canvas)("DeleteSelected").Visibility)
        Dim outline As Shapes.Path = Assert.IsType(Of Shapes.Path)(Assert.Single(d.Find(Of Canvas)("SelectionArea").Children))
        Assert.Equal({2.0, 1.0}, outline.StrokeDashArray)
        Assert.Equal(Visibility.Visible, d.Find(Of Canvas)("FurArea").Visibility)
    End Sub

    <Fact>
    Public Sub ATinctureSwatchRecoloursTheSelectedPart()
        Dim d As New Designer("5")
        ' On a fresh start field part 1 is the selected part, so the swatch recolours it. The
        ' change reaches the page through SetShieldChanges and enables SaveChanges.
        d.ClickTagged("TinctureArea", ChargeFill.BaseTinctures.Gules)
        Assert.Equal("A shield gules", d.Blazon)
        Assert.NotEqual(0, d.ShieldChanges)
        Assert.True(d.Find(Of Button)("SaveChanges").IsEnabled)
        ' The newest shape for part 1 is filled with opaque pure red (ARGB 255, 255, 0, 0).
        Dim fill As SolidColorBrush = Assert.IsType(Of SolidColorBrush)(CType(d.ShieldItems(False, 1).Last(), Shapes.Shape).Fill)
        Assert.Equal(Color.FromArgb(255, 255, 0, 0), fill.Color)

        ' FurArea is a separate panel of swatches, but a fur replaces the selected part's tincture
        ' in the same way.
        d.ClickTagged("FurArea", ChargeFill.BaseTinctures.Ermine)
        Assert.Equal("A shield ermine", d.Blazon)
    End Sub

    <Fact>
    Public Sub OneTinctureOnBothPartsIsRefused()
        ' Division 1, shown in these blazons as per pale, gives two field parts to colour.
        Dim d As New Designer("5", Saved.ShieldXml(1))
        d.ClickTagged("TinctureArea", ChargeFill.BaseTinctures.Gules)
        d.ShieldItems(False, 2).First().RaiseMouseLeftButtonUp()
        d.ClickTagged("TinctureArea", ChargeFill.BaseTinctures.Gules)
        ' When both parts have the same tincture, the blazon callback receives this message
        ' instead of a blazon.
        Assert.Equal("The same colour has been used twice. Please correct", d.Blazon)
        ' Choosing a different tincture for part 2 makes the shield valid again and brings the
        ' blazon back.
        d.ClickTagged("TinctureArea", ChargeFill.BaseTinctures.Vert)
        Assert.Equal("A shield per pale gules and vert", d.Blazon)
    End Sub

    <Fact>
    Public Sub ChequyAndMasonedSamplesFillTheField()
        Dim d As New Designer("5")
        ' MoreTincts swaps the plain swatches for the Chequy panel, hiding TinctureArea.
        d.Click("MoreTincts")
        Assert.Equal(Visibility.Visible, d.Find(Of Canvas)("Chequy").Visibility)
        Assert.Equal(Visibility.Collapsed, d.Find(Of Canvas)("TinctureArea").Visibility)

        ' Samples are found by their Tag, and the two values here are those whose blazons are
        ' asserted.
        d.ClickTagged("Chequy", 206)
        Assert.Equal("A shield chequy azure and argent", d.Blazon)
        d.ClickTagged("Chequy", 600)
        Assert.Equal("A shield masoned argent and sable", d.Blazon)

        ' The Back button is found by its Content, and it restores TinctureArea.
        d.Find(Of Canvas)("Chequy").Children.OfType(Of Button)().Single(Function(b) CStr(b.Content) = "Back").RaiseClick()
        Assert.Equal(Visibility.Collapsed, d.Find(Of Canvas)("Chequy").Visibility)
        Assert.Equal(Visibility.Visible, d.Find(Of Canvas)("TinctureArea").Visibility)
    End Sub

    <Fact>
    Public Sub BarryTakesItsCountFromTheSliderAndTwoTinctures()
        ' A barry field shows TinctureArea2 and the sldDivCount slider.
        Dim d As New Designer("5", Saved.ShieldXml(Shield.FieldDivisions.Barry))
        Dim slider As Slider = d.Find(Of Slider)("sldDivCount")
        Assert.Equal(Visibility.Visible, d.Find(Of Canvas)("TinctureArea2").Visibility)

        ' Setting Value in code raises the slider's change handling: 2 gives barry of eight with
        ' DivCount "8", and 1 gives barry of six.
        slider.Value = 2
        Assert.Equal("A shield Barry of eight azure and purpure", d.Blazon)
        Assert.Equal("8", d.Find(Of TextBlock)("DivCount").Text)
        slider.Value = 1
        Assert.Equal("A shield Barry of six azure and purpure", d.Blazon)

        Dim area As Canvas = d.Find(Of Canvas)("TinctureArea2")
        ' Both tincture lists share one canvas, split by the "Tincture 2" label. Swatches before
        ' the label set the first tincture and swatches after it set the second, so tags 1 and 5
        ' yield gules and or.
        Dim second As Integer = area.Children.IndexOf(area.Children.OfType(Of TextBlock)().Single(Function(t) t.Text = "Tincture 2"))
        area.Children.Take(second).OfType(Of Canvas)().First(Function(c) Equals(c.Tag, 1)).RaiseMouseLeftButtonUp()
        area.Children.Skip(second).OfType(Of Canvas)().First(Function(c) Equals(c.Tag, 5)).RaiseMouseLeftButtonUp()
        Assert.Equal("A shield Barry of six gules and or", d.Blazon)
    End Sub

End Class
