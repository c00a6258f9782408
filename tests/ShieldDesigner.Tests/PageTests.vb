Imports System.Windows.Browser
Imports System.Windows.Controls
Imports Xunit
Imports ShieldDesigner

' J12 save, J14 clear, J15 random example, J16 the tool panels.
Public Class PageTests

    <Fact>
    Public Sub SaveChangesWritesTheShieldAndTellsThePage()
        ' SaveChanges writes the shield to the isolated-storage file, where gules is stored as
        ' tinc1 1 on colour1. It calls ResetShieldChanges once and disables itself until the next
        ' change.
        Dim d As New Designer("5")
        d.ClickTagged("TinctureArea", ChargeFill.BaseTinctures.Gules)
        d.Click("SaveChanges")
        Assert.Contains("<colour1 filltype=""0"" tinc1=""1""", d.SavedShield())
        Assert.Equal(1, d.ShieldResets)
        Assert.False(d.Find(Of Button)("SaveChanges").IsEnabled)
    End Sub

    <Fact>
    Public Sub TheScriptableSaveWritesAShieldThatReadsBackTheSame()
        ' The start is per fess indented with a roundel charge. Vert then replaces only field part
        ' 1.
        Dim d As New Designer("5", Saved.ShieldXml(Shield.FieldDivisions.PerFess, Saved.SubOrdinary(Charge.SubOrdinaries.Roundel, 18, 6), Shield.LineTypes.Indented))
        Dim blazon As String = d.Blazon
        d.ClickTagged("TinctureArea", ChargeFill.BaseTinctures.Vert)
        ' The page is registered as the scriptable object "Page", so calling SaveShieldChanges on
        ' it here is the route the web page's own script takes.
        Assert.Same(d.Page, HtmlPage.GetScriptableObject("Page"))
        CType(HtmlPage.GetScriptableObject("Page"), Page).SaveShieldChanges()

        ' A new start on the written text reproduces the changed shield, showing that save and
        ' load agree.
        Dim again As New Designer("5", d.SavedShield())
        Assert.Equal("A shield per fess indented vert and purpure two plates", again.Blazon)
    End Sub

    <Fact>
    Public Sub ClearShieldBringsTheDefaultsBack()
        ' ClearShield drops both the division and the ordinary and returns to the default blazon.
        Dim d As New Designer("5", Saved.ShieldXml(Shield.FieldDivisions.PerBend, Saved.Ordinary(Charge.HonourableOrdinaries.Fess, 6)))
        d.Click("ClearShield")
        Assert.Equal("A shield azure", d.Blazon)
    End Sub

    <Fact>
    Public Sub RandomExampleInTransitionModeChangesFieldDivisionAndOrdinary()
        Dim d As New Designer("4")
        ' Rnd(-1) followed by Randomize(7) reseeds Visual Basic's generator, so this test gets the
        ' same random shield on every run.
        Rnd(-1)
        Randomize(7)
        d.Click("RandomShield")
        Assert.Equal("A shield per pale sable and vair a saltire ermines", d.Blazon)
    End Sub

    <Fact>
    Public Sub PanelButtonsBringTheirPanelForwardUnlessAPopupIsOpen()
        Dim d As New Designer("5")
        ' A panel button brings its grid forward to top 20 and sends the others back, TinctureGrid
        ' to 460 and OptionsSelection to 485.
        d.Click("DivisionLineSelect")
        Assert.Equal(20.0, Canvas.GetTop(d.Find(Of Grid)("DivLineGrid")))
        Assert.Equal(460.0, Canvas.GetTop(d.Find(Of Grid)("TinctureGrid")))
        d.Click("OptionsSelect")
        Assert.Equal(20.0, Canvas.GetTop(d.Find(Of Grid)("OptionsSelection")))
        d.Click("TinctureSelect")
        Assert.Equal(20.0, Canvas.GetTop(d.Find(Of Grid)("TinctureGrid")))
        Assert.Equal(485.0, Canvas.GetTop(d.Find(Of Grid)("OptionsSelection")))

        ' While AddOrdinary's popup is open, OptionsSelect leaves OptionsSelection behind at 485.
        d.ClickTool("AddOrdinary")
        d.Click("OptionsSelect")
        Assert.Equal(485.0, Canvas.GetTop(d.Find(Of Grid)("OptionsSelection")))
    End Sub

End Class
