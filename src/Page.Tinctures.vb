' Builds the tincture pickers and the charge-position popup, and applies a picked fill to the
' screen item that is currently selected. DrawTinctureSelection and DrawTinctureChooserDouble lay
' out clickable swatches or shield thumbnails. Each one carries its tincture in Tag and is wired
' to a click handler. SmallShield, DrawColourSelector and tbCentredText supply the individual
' thumbnails, swatches and captions. SetScreenItemColour writes a ChargeFill into the charge fill
' or shield field named by m_selectedScreenItem and then calls ChangeMade. ShowShieldPositions
' filters m_oaChargePosGroups against the main shield's honourable ordinary and field division,
' draws a preview per matching group into Icon2Area and opens Popup2.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes
Imports System.Windows.Browser

Partial Public Class Page
    Inherits UserControl

    ''' <summary>
    ''' Lays out three groups of clickable shield thumbnails: five colours and two metals go into
    ''' TinctureArea, and seven furs go into FurArea. Each group is its own Canvas, placed at top
    ''' 10, 110 and 210, so every position inside a group is relative to that canvas. Every
    ''' thumbnail gets a hand cursor, its BaseTinctures value in Tag, and SetItemAreaColour as its
    ''' click handler.
    ''' </summary>
    Private Sub DrawTinctureSelection()

        Dim theShieldBox As Canvas
        ' One Shield is reused for every thumbnail. Each block sets field 1 and then draws from
        ' it, so a block's SetFillType must come before its own SmallShield call. The second
        ' tincture passed is Sable in every block.
        Dim theShield As Shield = New Shield()
        Dim tinctObjCanv, metalObjCanv, furObjCanv As Canvas
        Dim theTB As TextBlock
        Dim theLine As Line

        ' Removes earlier content from TinctureArea before the colour and metal canvases are added
        ' to it.
        TinctureArea.Children.Clear()

        tinctObjCanv = New Canvas
        tinctObjCanv.SetValue(Canvas.TopProperty, 10.0)
        tinctObjCanv.SetValue(Canvas.LeftProperty, 10.0)

        theTB = New TextBlock
        theTB.SetValue(Canvas.TopProperty, 0.0)
        theTB.SetValue(Canvas.LeftProperty, 10.0)
        theTB.Text = "Colours"
        tinctObjCanv.Children.Add(theTB)

        ' The heading rule runs along y 8 out to x 230. Its X1 is 60 here, 50 for Metals and 40
        ' for Furs, so it starts further left as the heading word gets shorter.
        theLine = New Line
        theLine.X1 = 60.0
        theLine.Y1 = 8.0
        theLine.Y2 = 8.0
        theLine.X2 = 230.0
        theLine.Stroke = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
        theLine.StrokeThickness = 1.0
        tinctObjCanv.Children.Add(theLine)

        theShield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Sable, ChargeFill.BaseTinctures.Sable)
        ' SmallShield takes top before left, so the colour thumbnails form one row at top 20 with
        ' lefts 10, 55, 100, 145 and 190, each 45 apart. Each caption sits below at top 70 as a
        ' 40-wide block starting at the same left.
        theShieldBox = SmallShield(theShield, 20.0, 10.0)
        theShieldBox.Tag = ChargeFill.BaseTinctures.Sable
        theShieldBox.Cursor = Cursors.Hand
        AddHandler theShieldBox.MouseLeftButtonUp, AddressOf SetItemAreaColour
        tinctObjCanv.Children.Add(theShieldBox)
        tinctObjCanv.Children.Add(tbCentredText("Sable", 70.0, 10.0, 40.0))

        theShield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Azure, ChargeFill.BaseTinctures.Sable)
        theShieldBox = SmallShield(theShield, 20.0, 55.0)
        theShieldBox.Tag = ChargeFill.BaseTinctures.Azure
        theShieldBox.Cursor = Cursors.Hand
        AddHandler theShieldBox.MouseLeftButtonUp, AddressOf SetItemAreaColour
        tinctObjCanv.Children.Add(theShieldBox)
        tinctObjCanv.Children.Add(tbCentredText("Azure", 70.0, 55.0, 40.0))

        theShield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Gules, ChargeFill.BaseTinctures.Sable)
        theShieldBox = SmallShield(theShield, 20.0, 100.0)
        theShieldBox.Tag = ChargeFill.BaseTinctures.Gules
        theShieldBox.Cursor = Cursors.Hand
        AddHandler theShieldBox.MouseLeftButtonUp, AddressOf SetItemAreaColour
        tinctObjCanv.Children.Add(theShieldBox)
        tinctObjCanv.Children.Add(tbCentredText("Gules", 70.0, 100.0, 40.0))

        theShield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Vert, ChargeFill.BaseTinctures.Sable)
        theShieldBox = SmallShield(theShield, 20.0, 145.0)
        theShieldBox.Tag = ChargeFill.BaseTinctures.Vert
        theShieldBox.Cursor = Cursors.Hand
        AddHandler theShieldBox.MouseLeftButtonUp, AddressOf SetItemAreaColour
        tinctObjCanv.Children.Add(theShieldBox)
        tinctObjCanv.Children.Add(tbCentredText("Vert", 70.0, 145.0, 40.0))

        theShield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Purpure, ChargeFill.BaseTinctures.Sable)
        theShieldBox = SmallShield(theShield, 20.0, 190.0)
        theShieldBox.Tag = ChargeFill.BaseTinctures.Purpure
        theShieldBox.Cursor = Cursors.Hand
        AddHandler theShieldBox.MouseLeftButtonUp, AddressOf SetItemAreaColour
        tinctObjCanv.Children.Add(theShieldBox)
        tinctObjCanv.Children.Add(tbCentredText("Purpure", 70.0, 190.0, 40.0))

        TinctureArea.Children.Add(tinctObjCanv)


        metalObjCanv = New Canvas
        metalObjCanv.SetValue(Canvas.TopProperty, 110.0)
        metalObjCanv.SetValue(Canvas.LeftProperty, 10.0)
        theTB = New TextBlock
        theTB.SetValue(Canvas.TopProperty, 0.0)
        theTB.SetValue(Canvas.LeftProperty, 10.0)
        theTB.Text = "Metals"
        metalObjCanv.Children.Add(theTB)

        theLine = New Line
        theLine.X1 = 50.0
        theLine.Y1 = 8.0
        theLine.Y2 = 8.0
        theLine.X2 = 230.0
        theLine.Stroke = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
        theLine.StrokeThickness = 1.0
        metalObjCanv.Children.Add(theLine)

        ' The Gold member is captioned with the heraldic word Or.
        theShield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Gold, ChargeFill.BaseTinctures.Sable)
        theShieldBox = SmallShield(theShield, 20.0, 10.0)
        theShieldBox.Tag = ChargeFill.BaseTinctures.Gold
        theShieldBox.Cursor = Cursors.Hand
        AddHandler theShieldBox.MouseLeftButtonUp, AddressOf SetItemAreaColour
        metalObjCanv.Children.Add(theShieldBox)
        metalObjCanv.Children.Add(tbCentredText("Or", 70.0, 10.0, 40.0))

        theShield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Argent, ChargeFill.BaseTinctures.Sable)
        theShieldBox = SmallShield(theShield, 20.0, 55.0)
        theShieldBox.Tag = ChargeFill.BaseTinctures.Argent
        theShieldBox.Cursor = Cursors.Hand
        AddHandler theShieldBox.MouseLeftButtonUp, AddressOf SetItemAreaColour
        metalObjCanv.Children.Add(theShieldBox)
        metalObjCanv.Children.Add(tbCentredText("Argent", 70.0, 55.0, 40.0))

        TinctureArea.Children.Add(metalObjCanv)


        furObjCanv = New Canvas
        furObjCanv.SetValue(Canvas.TopProperty, 210.0)
        furObjCanv.SetValue(Canvas.LeftProperty, 10.0)
        Dim myTextB As TextBlock

        myTextB = New TextBlock
        myTextB.SetValue(Canvas.TopProperty, 0.0)
        myTextB.SetValue(Canvas.LeftProperty, 10.0)
        myTextB.Text = "Furs"
        furObjCanv.Children.Add(myTextB)

        theLine = New Line
        theLine.X1 = 40.0
        theLine.Y1 = 8.0
        theLine.Y2 = 8.0
        theLine.X2 = 230.0
        theLine.Stroke = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
        theLine.StrokeThickness = 1.0
        furObjCanv.Children.Add(theLine)

        ' Fur thumbnails are 50 apart (lefts 10, 60, 110, 160). Their captions are 50 wide and
        ' start 5 further left, for example 5 to 55 for the shield at left 10.
        theShield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Ermine, ChargeFill.BaseTinctures.Sable)
        theShieldBox = SmallShield(theShield, 20.0, 10.0)
        theShieldBox.Tag = ChargeFill.BaseTinctures.Ermine
        theShieldBox.Cursor = Cursors.Hand
        AddHandler theShieldBox.MouseLeftButtonUp, AddressOf SetItemAreaColour
        furObjCanv.Children.Add(theShieldBox)
        furObjCanv.Children.Add(tbCentredText("Ermine", 70.0, 5.0, 50.0))

        theShield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Ermines, ChargeFill.BaseTinctures.Sable)
        theShieldBox = SmallShield(theShield, 20.0, 60.0)
        theShieldBox.Tag = ChargeFill.BaseTinctures.Ermines
        theShieldBox.Cursor = Cursors.Hand
        AddHandler theShieldBox.MouseLeftButtonUp, AddressOf SetItemAreaColour
        furObjCanv.Children.Add(theShieldBox)
        furObjCanv.Children.Add(tbCentredText("Ermines", 70.0, 55.0, 50.0))

        theShield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Erminois, ChargeFill.BaseTinctures.Sable)
        theShieldBox = SmallShield(theShield, 20.0, 110.0)
        theShieldBox.Tag = ChargeFill.BaseTinctures.Erminois
        theShieldBox.Cursor = Cursors.Hand
        AddHandler theShieldBox.MouseLeftButtonUp, AddressOf SetItemAreaColour
        furObjCanv.Children.Add(theShieldBox)
        furObjCanv.Children.Add(tbCentredText("Erminois", 70.0, 105.0, 50.0))

        theShield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Potent, ChargeFill.BaseTinctures.Sable)
        theShieldBox = SmallShield(theShield, 20.0, 160.0)
        theShieldBox.Tag = ChargeFill.BaseTinctures.Potent
        theShieldBox.Cursor = Cursors.Hand
        AddHandler theShieldBox.MouseLeftButtonUp, AddressOf SetItemAreaColour
        furObjCanv.Children.Add(theShieldBox)
        furObjCanv.Children.Add(tbCentredText("Potent", 70.0, 155.0, 50.0))

        theShield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.CounterPotent, ChargeFill.BaseTinctures.Sable)
        ' Counter Potent and Vair start a second fur row at top 100. The Counter Potent caption is
        ' split over two lines, at top 150 and top 165.
        theShieldBox = SmallShield(theShield, 100.0, 10.0)
        theShieldBox.Tag = ChargeFill.BaseTinctures.CounterPotent
        theShieldBox.Cursor = Cursors.Hand
        AddHandler theShieldBox.MouseLeftButtonUp, AddressOf SetItemAreaColour
        furObjCanv.Children.Add(theShieldBox)
        furObjCanv.Children.Add(tbCentredText("Counter", 150.0, 5.0, 50.0))
        furObjCanv.Children.Add(tbCentredText("Potent", 165.0, 5.0, 50.0))

        theShield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.vair, ChargeFill.BaseTinctures.Sable)
        theShieldBox = SmallShield(theShield, 100.0, 60.0)
        theShieldBox.Tag = ChargeFill.BaseTinctures.vair
        theShieldBox.Cursor = Cursors.Hand
        AddHandler theShieldBox.MouseLeftButtonUp, AddressOf SetItemAreaColour
        furObjCanv.Children.Add(theShieldBox)
        furObjCanv.Children.Add(tbCentredText("Vair", 150.0, 55.0, 50.0))


        FurArea.Children.Add(furObjCanv)
        ' MoreTincts is made visible only for modes ordered after DivOfField in ShieldDesignMode.
        ' Nothing here hides it again for other modes.
        If m_iShieldMode > utils.ShieldDesignMode.DivOfField Then
            MoreTincts.Visibility = System.Windows.Visibility.Visible
        End If

    End Sub

    ''' <summary>
    ''' Returns a Canvas placed at (v_top, v_left) that holds one swatch. The swatch is 20 wide,
    ''' inset 2 from the canvas corner, v_Height tall (20 unless given), and painted with v_CFill's
    ''' small-size fill.
    ''' </summary>
    Private Function DrawColourSelector(ByVal v_CFill As ChargeFill, ByVal v_top As Double, ByVal v_left As Double, Optional ByVal v_Height As Double = 20.0) As Canvas

        Dim theCanv As Canvas = New Canvas
        Dim ci As Rectangle = New Rectangle

        theCanv.SetValue(Canvas.TopProperty, v_top)
        theCanv.SetValue(Canvas.LeftProperty, v_left)

        ci.SetValue(Canvas.TopProperty, 2.0)
        ci.SetValue(Canvas.LeftProperty, 2.0)
        ci.Width = 20
        ci.Height = v_Height
        ci.Fill = v_CFill.GetFill(ChargeFill.FillTransform.Small)
        theCanv.Children.Add(ci)

        Return theCanv

    End Function

    ''' <summary>
    ''' Builds two identical rows of swatches, one for each tincture. For example, tincture 2 has
    ''' rowTop = 110, its first row at top 130 and its second at top 160.
    ''' </summary>
    Private Sub DrawTinctureChooserDouble()

        Dim theCFill As ChargeFill
        Dim theCanv As Canvas
        Dim rowTop, lowerRowTop As Double
        Dim theTB As TextBlock

        ' A single ChargeFill is refilled for every swatch. FillType and TinctureValue1 are set
        ' just before each DrawColourSelector call.
        theCFill = New ChargeFill

        For tinctureRow = 1 To 2
            rowTop = 10 + (tinctureRow - 1) * 100

            theTB = New TextBlock
            theTB.Text = "Tincture " & tinctureRow
            theTB.SetValue(Canvas.TopProperty, rowTop)
            theTB.SetValue(Canvas.LeftProperty, 10.0)
            TinctureArea2.Children.Add(theTB)

            ' Values 0 to 6 make the upper row of 20-high swatches, 20 below the label, at lefts
            ' 10, 40, ... 190 (10 + num * 30).
            For num = 0 To 6

                theCFill.FillType = ChargeFill.FillTypes.Tincture
                theCFill.TinctureValue1 = num

                theCanv = DrawColourSelector(theCFill, rowTop + 20.0, (10 + (num * 30)))
                ' Tag holds the plain integer tincture value. The row decides the handler:
                ' SetItemArea1Colour for tincture 1 and SetItemArea2Colour for tincture 2.
                theCanv.Tag = num
                theCanv.Cursor = Cursors.Hand
                If tinctureRow = 1 Then
                    AddHandler theCanv.MouseLeftButtonUp, AddressOf SetItemArea1Colour
                Else
                    AddHandler theCanv.MouseLeftButtonUp, AddressOf SetItemArea2Colour
                End If
                TinctureArea2.Children.Add(theCanv)
            Next

            lowerRowTop = rowTop + 50
            Dim swatchLeft As Double = 10

            ' Values 7 to 12 make a lower row of 40-high swatches. swatchLeft starts again at 10,
            ' so this row sits at lefts 10, 40, ... 160 instead of continuing on from the upper
            ' row.
            For num = 7 To 12

                theCFill.FillType = ChargeFill.FillTypes.Tincture
                theCFill.TinctureValue1 = num

                theCanv = DrawColourSelector(theCFill, lowerRowTop, swatchLeft, 40)
                theCanv.Tag = num
                theCanv.Cursor = Cursors.Hand
                If tinctureRow = 1 Then
                    AddHandler theCanv.MouseLeftButtonUp, AddressOf SetItemArea1Colour
                Else
                    AddHandler theCanv.MouseLeftButtonUp, AddressOf SetItemArea2Colour
                End If
                TinctureArea2.Children.Add(theCanv)
                swatchLeft += 30
            Next

        Next

    End Sub

    ''' <summary>
    ''' Draws v_Shield as a thumbnail into a new Canvas at top v_t, left v_l. m_bEnableAreaSelection
    ''' is False while DrawShieldField runs and is then set to True, whatever it was before the
    ''' call. If DrawShieldField throws, the flag stays False.
    ''' </summary>
    Private Function SmallShield(ByVal v_Shield As Shield, ByVal v_t As Double, ByVal v_l As Double) As Canvas

        Dim tb1 As Canvas = New Canvas

        m_bEnableAreaSelection = False
        tb1.SetValue(Canvas.TopProperty, v_t)
        tb1.SetValue(Canvas.LeftProperty, v_l)
        DrawShieldField(tb1, utils.RectTypes.Thumbs, v_Shield, False)
        m_bEnableAreaSelection = True
        Return tb1

    End Function

    ''' <summary>
    ''' Makes a TextBlock v_width wide at (v_top, v_left), with its text centred across that width.
    ''' The parameter order is top, then left.
    ''' </summary>
    Private Function tbCentredText(ByVal v_sText As String, ByVal v_top As Double, ByVal v_left As Double, ByVal v_width As Double) As TextBlock
        Dim tb As TextBlock = New TextBlock
        tb.SetValue(Canvas.TopProperty, v_top)
        tb.SetValue(Canvas.LeftProperty, v_left)
        tb.Width = v_width
        tb.Text = v_sText
        tb.TextAlignment = TextAlignment.Center
        Return tb
    End Function

    ''' <summary>
    ''' Writes a picked fill into the item that m_selectedScreenItem names. For a charge, fillNum 1
    ''' targets Fill1 and any other value targets Fill2; FillType and both tincture values are
    ''' copied one by one into the existing fill object. For a division of the field, itemNum 1 to 3
    ''' picks the shield field to change. Any other item number or area type changes nothing, but
    ''' ChangeMade still runs. No redraw is called here.
    ''' </summary>
    Private Sub SetScreenItemColour(ByVal v_chargefill As ChargeFill)

        Select Case m_selectedScreenItem.areaType
            Case utils.ScreenAreaTypes.Charge
                Dim mc As Charge = m_theShield.GetCharge(m_selectedScreenItem.itemNum)
                ' The fill type and tinctures go to the fill the selected area shows.
                If m_selectedScreenItem.fillNum = 1 Then
                    mc.Fill1.FillType = v_chargefill.FillType
                    mc.Fill1.TinctureValue1 = v_chargefill.TinctureValue1
                    mc.Fill1.TinctureValue2 = v_chargefill.TinctureValue2
                Else
                    mc.Fill2.FillType = v_chargefill.FillType
                    mc.Fill2.TinctureValue1 = v_chargefill.TinctureValue1
                    mc.Fill2.TinctureValue2 = v_chargefill.TinctureValue2
                End If
                ' Jumps past the remaining cases straight to ChangeMade, which is the same place
                ' the Select would reach on its own.
                GoTo finish

            Case utils.ScreenAreaTypes.DivisionOfField
                Select Case m_selectedScreenItem.itemNum
                    Case 1
                        m_theShield(1).SetFillType(v_chargefill.FillType, v_chargefill.TinctureValue1, v_chargefill.TinctureValue2)
                    Case 2
                        m_theShield(2).SetFillType(v_chargefill.FillType, v_chargefill.TinctureValue1, v_chargefill.TinctureValue2)
                    Case 3
                        m_theShield(3).SetFillType(v_chargefill.FillType, v_chargefill.TinctureValue1, v_chargefill.TinctureValue2)
                End Select

        End Select

finish:
        ChangeMade()

    End Sub

    ''' <summary>
    ''' Click handler. The sender Canvas's Tag is converted with CInt into FieldLineType. The main
    ''' shield is redrawn before ChangeMade is called.
    ''' </summary>
    Private Sub SetDivisionLine(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim theCanvas As Canvas = sender
        m_theShield.FieldLineType = CInt(theCanvas.Tag)
        DrawMainShield()
        ChangeMade()
    End Sub

    ''' <summary>
    ''' Click handler that fills Icon2Area with one preview thumbnail for each charge position group
    ''' that fits the current main shield, then shows Popup2. The clicked Canvas's Tag must hold a
    ''' SubOrdinaryInfo. Each thumbnail receives that info in its Tag and calls SetSubOrdinary when
    ''' clicked.
    ''' </summary>
    Public Sub ShowShieldPositions(ByVal sender As Object, ByVal e As RoutedEventArgs)

        Dim theCanv As Canvas = sender
        Dim theCanv2 As Canvas
        Dim theShield As Shield
        ' Remembers the ordinary of the last drawn group that had one. It starts at None, so the
        ' first such group always counts as a change of ordinary.
        Dim lastHonOrd As Charge.HonourableOrdinaries = Charge.HonourableOrdinaries.None
        Dim doDraw As Boolean
        Dim spaceBetweenShields As Double = 50

        Dim newSubOrdinaryToPut As SubOrdinaryInfo
        newSubOrdinaryToPut = theCanv.Tag

        Popup2Title.Text = "Select the position on the shield"
        Popup2ItemDetails.Text = "Please now select the number and position on the shield for your selected charge."

        ' The preview shield's fields 1 and 2 are set to Sable and Gules once, here. For each
        ' thumbnail it is then cleared of charges and given the group's division.
        theShield = New Shield
        Dim thumbTop As Double = 0
        Dim thumbLeft As Double = 10
        Dim thumbWidth As Double = 40.0

        theShield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Sable, ChargeFill.BaseTinctures.Sable)
        theShield(2).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Gules, ChargeFill.BaseTinctures.Sable)
        theShield.DivisionOfField = Shield.FieldDivisions.None

        Icon2Area.Children.Clear()

        ' The loop starts at index 1, so element 0 of m_oaChargePosGroups is never shown.
        For num = 1 To UBound(m_oaChargePosGroups)

            doDraw = False

            ' A group is shown in three cases: it needs neither an ordinary nor a division and the
            ' main shield has no honourable ordinary; or its ordinary is present on the main
            ' shield; or the main shield has no ordinary and the group's division equals the main
            ' shield's. So once the shield carries an ordinary, plain groups and division-only
            ' groups are hidden.
            If m_oaChargePosGroups(num).OnHonourableOrd = Charge.HonourableOrdinaries.None And _
                m_oaChargePosGroups(num).FieldDivision = Shield.FieldDivisions.None And _
                m_theShield.GetHonourableOrd(True) = Charge.HonourableOrdinaries.None Then
                doDraw = True
            Else

                If Not m_oaChargePosGroups(num).OnHonourableOrd = Charge.HonourableOrdinaries.None _
                              And m_theShield.ContainsHonouableOrd(m_oaChargePosGroups(num).OnHonourableOrd) Then
                    doDraw = True
                End If

                If m_theShield.GetHonourableOrd(True) = Charge.HonourableOrdinaries.None And _
                    Not m_oaChargePosGroups(num).FieldDivision = Shield.FieldDivisions.None Then
                    If m_theShield.DivisionOfField = m_oaChargePosGroups(num).FieldDivision Then
                        doDraw = True
                    End If
                End If

            End If

            If doDraw Then
                theShield.ClearCharges()
                theShield.DivisionOfField = m_oaChargePosGroups(num).FieldDivision

                If m_oaChargePosGroups(num).OnHonourableOrd <> Charge.HonourableOrdinaries.None Then

                    ' A new honourable ordinary starts a fresh row unless the current row is still
                    ' empty (thumbLeft = 10). This keeps each ordinary's positions together only if
                    ' groups of the same ordinary are adjacent in the array.
                    If Not m_oaChargePosGroups(num).OnHonourableOrd = lastHonOrd Then
                        lastHonOrd = m_oaChargePosGroups(num).OnHonourableOrd
                        If thumbLeft > 10 Then
                            thumbLeft = 10
                            thumbTop = thumbTop + spaceBetweenShields
                        End If
                    End If
                    theShield.AddHonourableOrdinary(m_oaChargePosGroups(num).OnHonourableOrd, -1)
                End If

                ' DotSize 1, 2 or 3 adds a small, medium or large argent dot at the group's Key.
                ' Any other size adds no dot, leaving just the field and any ordinary.
                Select Case m_oaChargePosGroups(num).DotSize
                    Case 1
                        theShield.AddSubOrdinary(Charge.SubOrdinaries.Dot, m_oaChargePosGroups(num).Key, -1, ChargeFill.BaseTinctures.Argent)
                    Case 2
                        theShield.AddSubOrdinary(Charge.SubOrdinaries.MediumDot, m_oaChargePosGroups(num).Key, -1, ChargeFill.BaseTinctures.Argent)
                    Case 3
                        theShield.AddSubOrdinary(Charge.SubOrdinaries.LargeDot, m_oaChargePosGroups(num).Key, -1, ChargeFill.BaseTinctures.Argent)
                End Select

                ' thumbLeft moves across by thumbWidth and thumbTop moves down by
                ' spaceBetweenShields.
                theCanv2 = SmallShield(theShield, thumbTop, thumbLeft)

                ' shieldPos is set to this group's Key just before the info is stored in the
                ' thumbnail's Tag, so the Tag carries the position that the thumbnail shows.
                newSubOrdinaryToPut.shieldPos = m_oaChargePosGroups(num).Key
                theCanv2.Tag = newSubOrdinaryToPut
                theCanv2.Cursor = Cursors.Hand
                AddHandler theCanv2.MouseLeftButtonUp, AddressOf SetSubOrdinary
                Icon2Area.Children.Add(theCanv2)
                thumbLeft = thumbLeft + thumbWidth

                ' Wrapping at 320 gives eight thumbnails per row, at left 10, 50, ... 290. After
                ' the one at 290, thumbLeft becomes 330 and the next goes to left 10, 50 lower.
                If thumbLeft > 320 Then
                    thumbLeft = 10
                    thumbTop = thumbTop + spaceBetweenShields
                End If

            End If

        Next num

        ' The popup is shown even when no group passed the filter, in which case Icon2Area is left
        ' empty.
        Popup2.Visibility = Windows.Visibility.Visible

    End Sub


End Class
