Imports System.Windows
Imports System.Windows.Controls
Imports Xunit

' J1: the host starts App with its init parameters; J13: the saved shield comes back at start.
Public Class StartTests

    <Fact>
    Public Sub FullModeStartsOnAFreshStoreWithEveryTool()
        ' A fresh store in mode "5" sends exactly one blazon and no script to eval. It shows both
        ' the charge and the division tools, and ChargeOptions holds an element tagged with the
        ' string "2".
        Dim d As New Designer("5")
        Assert.Equal({"A shield azure"}, d.Blazons)
        Assert.Empty(d.Evaluated)
        Assert.Contains(Designer.Descendants(d.Find(Of Canvas)("AddOrdinary")).OfType(Of TextBlock)(), Function(t) t.Text = "A Charge")
        Assert.Contains(Designer.Descendants(d.Find(Of Canvas)("AddFieldDivision")).OfType(Of TextBlock)(), Function(t) t.Text = "Division")
        Assert.NotNull(d.Tagged("ChargeOptions", "2"))
    End Sub

    <Fact>
    Public Sub LowerModeLacksTheChargeTool()
        ' Mode "3" drops the "A Charge" text but keeps the division tool.
        Dim d As New Designer("3")
        Assert.DoesNotContain(Designer.Descendants(d.Find(Of Canvas)("AddOrdinary")).OfType(Of TextBlock)(), Function(t) t.Text = "A Charge")
        Assert.Contains(Designer.Descendants(d.Find(Of Canvas)("AddFieldDivision")).OfType(Of TextBlock)(), Function(t) t.Text = "Division")
    End Sub

    <Fact>
    Public Sub NonNumericModeIsReportedToThePage()
        ' A mode that is not a number fails during start-up, so no root visual is set and no
        ' blazon is sent. The error reaches the page as one eval script that throws an Error
        ' naming Application_Startup.
        Dim d As New Designer("five")
        Assert.Null(d.App.RootVisual)
        Assert.Empty(d.Blazons)
        Dim report As String = Assert.Single(d.Evaluated)
        Assert.StartsWith("throw new Error(""Unhandled Error in Silverlight 2 Application ", report)
        Assert.Contains("Application_Startup", report)
    End Sub

    <Fact>
    Public Sub SavedShieldIsBackAfterAStart()
        ' The attributes end with two spaces before "/>", which the reader still accepts. Division
        ' 1 and partition 1 come back as per pale embattled, and the charge reads as a bend gules.
        Dim saved As String = "<SHIELD><version number=""5"" /><field_colours>" &
            "<colour1 filltype=""0"" tinc1=""2"" tinc2=""0""  /><colour2 filltype=""0"" tinc1=""4"" tinc2=""0""  /><colour3 filltype=""0"" tinc1=""6"" tinc2=""0""  />" &
            "</field_colours><division type=""1"" /><partition type=""1"" />" &
            "<CHARGES><charge type=""1"" subtype=""3"" ><colour filltype=""0"" tinc1=""1"" tinc2=""6""  /></charge></CHARGES></SHIELD>"
        Dim d As New Designer("5", saved)
        Assert.Equal("A shield per pale embattled azure and purpure a bend gules", d.Blazon)
        Assert.Equal(Visibility.Collapsed, d.Find(Of Canvas)("loadwarning0").Visibility)
    End Sub

    <Fact>
    Public Sub CorruptSavedShieldWarnsAndKeepsWhatWasRead()
        ' The text lacks a version, a division and two of the colours. The load warning shows, yet
        ' colour1's tinc1 1, read before the gaps, still colours the field gules.
        Dim d As New Designer("5", "<SHIELD><field_colours><colour1 filltype=""0"" tinc1=""1"" tinc2=""0"" /></field_colours></SHIELD>")
        Assert.Equal(Visibility.Visible, d.Find(Of Canvas)("loadwarning0").Visibility)
        Assert.Equal("A shield gules", d.Blazon)
    End Sub

End Class
