' Fills the charge-picker popup with small sample shields, one row of up to four per 80 units of
' height, for the page chosen by m_iChargesPageNumber: honourable ordinaries, cross-shaped
' sub-ordinaries or roundels. One Shield instance, shdTemp, is reused for every sample. Each
' sample gets a charge, is drawn by SmallShield into a Canvas, is tagged and wired to a click
' handler, and then its charges are cleared before the next sample. Honourable ordinary samples
' carry the enum value in Tag and go to SetHonourableOrdinary. Sub-ordinary samples carry a
' SubOrdinaryInfo and go to ShowShieldPositions. After the grid is built, the popup page id is
' set, ShowChargeOptions runs and the popup is made visible.
Imports System.Windows
Imports System.Windows.Browser
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Ink
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes


Partial Public Class Page
    Inherits UserControl

    ''' <summary>
    ''' Rebuilds IconArea from scratch on every call. The layout is written out by hand, one block
    ''' per sample. To add a sample, copy a block, give it the next free column (10, 70, 130, 190)
    ''' or start a new row, and keep its ClearCharges call so the sample holds only its own charge.
    ''' </summary>
    Private Sub ShowPopupOrdinaries()

        ' Set up potential list here                              
        ' Honourables: pale, fess, chief, bend, bendsinister, saltire, cheveron
        '              quarter, cross, bordure, pile
        '
        ' Subordinaries: fillet, sainture, baton, gore, gusset, pall
        '                inescutcheon, shield
        '
        ' These are data driven - so will just extend the data load out and
        '  create these options dynmically

        'Add honorable ordinaries
        ' Let's start with a single line of honorables

        Dim cnvasShield As Canvas
        ' One SubOrdinaryInfo is declared for the whole method. Before each sub-ordinary sample is
        ' tagged, both its subOrdType and its tincture are reassigned, so no value is carried over
        ' from the sample before.
        Dim subOrdInfo As New SubOrdinaryInfo
        ' Scratch shield used only to render previews. Its field and charges are changed per
        ' sample and it is dropped when the method returns.
        Dim shdTemp As New Shield



        ' Receives the index that AddSubOrdinary returns, so the roundel page can reach the charge
        ' it just added through GetCharge and recolour it.
        Dim iSelected As Integer
        ' Top of the current row of shields. It starts at 0 and grows by 80 at each row break, so
        ' rows sit at 0, 80 and 160.
        Dim dShieldTop As Double = 0.0
        ' Each label is placed 45 below its shield, at the shield's left (10, 70, 130 or 190), so
        ' the samples of a row stand 60 apart. For example, the third row has its shields at top
        ' 160 and its labels at 205.
        Dim dLabelTop As Double = dShieldTop + 45.0


        ' Runs before any samples are built, so the popup opens with every option disabled.
        ' ShowChargeOptions is only called at the end of the method.
        DisableAllOptions()

        ' Both entries 1 and 2 of the scratch shield get the tincture fill type. Entry 1 is sable
        ' and entry 2 is gules, and sable is passed as the second tincture both times. Only entry
        ' 1 is changed again later, on the roundel page.
        shdTemp(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Sable, ChargeFill.BaseTinctures.Sable)
        shdTemp(2).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Gules, ChargeFill.BaseTinctures.Sable)
        ' With no division, each preview shows its charge on a single undivided field.
        shdTemp.DivisionOfField = Shield.FieldDivisions.None

        ' Removes the samples and labels of the page shown before. Without this, switching pages
        ' would stack new shields over the old ones at the same coordinates.
        IconArea.Children.Clear()

        ' Any page number other than 0, 1 or 2 falls through with no samples. IconArea is then
        ' left empty and the popup title and details text are not changed.
        Select Case m_iChargesPageNumber
            Case 0 ' Honourable Ordinaries

                ' Pale
                shdTemp.AddHonourableOrdinary(Charge.HonourableOrdinaries.Pale, -1)
                ' SmallShield takes the top first and the left second, so this first sample sits
                ' at top 0, left 10.
                cnvasShield = SmallShield(shdTemp, dShieldTop, 10)
                ' SetHonourableOrdinary and SetHonourableOrdinaryHelpText receive this canvas as
                ' sender, so the Tag is how they can tell which ordinary was chosen.
                cnvasShield.Tag = Charge.HonourableOrdinaries.Pale
                cnvasShield.Cursor = Cursors.Hand
                ' A click adds the ordinary, and hovering calls SetHonourableOrdinaryHelpText.
                ' Only this page wires a MouseEnter handler; the sub-ordinary pages respond to
                ' clicks alone.
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf SetHonourableOrdinary
                AddHandler cnvasShield.MouseEnter, AddressOf SetHonourableOrdinaryHelpText
                IconArea.Children.Add(cnvasShield)
                ' The label is 40 wide and starts at the same left as its shield, so the text is
                ' centred under that column.
                IconArea.Children.Add(tbCentredText("Pale", dLabelTop, 10.0, 40.0))
                ' Clears the pale before the fess is added. Otherwise the next preview would show
                ' both ordinaries together, or whatever AddHonourableOrdinary does when an
                ' ordinary is already present.
                shdTemp.ClearCharges()

                ' Fess
                shdTemp.AddHonourableOrdinary(Charge.HonourableOrdinaries.Fess, -1)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 70)
                cnvasShield.Tag = Charge.HonourableOrdinaries.Fess
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf SetHonourableOrdinary
                AddHandler cnvasShield.MouseEnter, AddressOf SetHonourableOrdinaryHelpText
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Fess", dLabelTop, 70.0, 40.0))
                shdTemp.ClearCharges()

                ' Chief
                shdTemp.AddHonourableOrdinary(Charge.HonourableOrdinaries.Chief, -1)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 130)
                cnvasShield.Tag = Charge.HonourableOrdinaries.Chief
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf SetHonourableOrdinary
                AddHandler cnvasShield.MouseEnter, AddressOf SetHonourableOrdinaryHelpText
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Chief", dLabelTop, 130.0, 40.0))
                shdTemp.ClearCharges()

                ' Bend
                shdTemp.AddHonourableOrdinary(Charge.HonourableOrdinaries.Bend, -1)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 190)
                cnvasShield.Tag = Charge.HonourableOrdinaries.Bend
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf SetHonourableOrdinary
                AddHandler cnvasShield.MouseEnter, AddressOf SetHonourableOrdinaryHelpText
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Bend", dLabelTop, 190.0, 40.0))

                ' Four samples fill a row, at 10, 70, 130 and 190. Both tops then move down by 80
                ' together, so each label keeps its 45 offset from its shield.
                dShieldTop += 80
                ' After this break the second row of shields sits at top 80 and its labels at 125.
                dLabelTop += 80

                shdTemp.ClearCharges()
                ' Bend Sinister
                shdTemp.AddHonourableOrdinary(Charge.HonourableOrdinaries.BendSinister, -1)
                ' Bend Sinister starts the second row, back in the left column at 10.
                cnvasShield = SmallShield(shdTemp, dShieldTop, 10)
                cnvasShield.Tag = Charge.HonourableOrdinaries.BendSinister
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf SetHonourableOrdinary
                AddHandler cnvasShield.MouseEnter, AddressOf SetHonourableOrdinaryHelpText
                IconArea.Children.Add(cnvasShield)
                ' The name does not fit in one 40-wide label, so it is split over two TextBlocks
                ' at the same left.
                IconArea.Children.Add(tbCentredText("Bend", dLabelTop, 10.0, 40.0))
                ' This is the second line of a two-line label, 13 below the first line.
                IconArea.Children.Add(tbCentredText("Sinister", dLabelTop + 13.0, 10.0, 40.0))

                shdTemp.ClearCharges()
                ' Saltire
                shdTemp.AddHonourableOrdinary(Charge.HonourableOrdinaries.Saltire, -1)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 70)
                cnvasShield.Tag = Charge.HonourableOrdinaries.Saltire
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf SetHonourableOrdinary
                AddHandler cnvasShield.MouseEnter, AddressOf SetHonourableOrdinaryHelpText
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Saltire", dLabelTop, 70.0, 40.0))

                shdTemp.ClearCharges()
                ' Cheveron
                shdTemp.AddHonourableOrdinary(Charge.HonourableOrdinaries.Cheveron, -1)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 130)
                cnvasShield.Tag = Charge.HonourableOrdinaries.Cheveron
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf SetHonourableOrdinary
                AddHandler cnvasShield.MouseEnter, AddressOf SetHonourableOrdinaryHelpText
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Cheveron", dLabelTop, 130.0, 40.0))

                shdTemp.ClearCharges()
                ' Quarter
                shdTemp.AddHonourableOrdinary(Charge.HonourableOrdinaries.Quarter, -1)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 190)
                cnvasShield.Tag = Charge.HonourableOrdinaries.Quarter
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf SetHonourableOrdinary
                AddHandler cnvasShield.MouseEnter, AddressOf SetHonourableOrdinaryHelpText
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Quarter", dLabelTop, 190.0, 40.0))

                ' Second row break: shields move to top 160 and labels to 205. Only two samples
                ' follow, so the third row uses columns 10 and 70.
                dShieldTop += 80
                dLabelTop += 80

                shdTemp.ClearCharges()
                ' Cross
                shdTemp.AddHonourableOrdinary(Charge.HonourableOrdinaries.Cross, -1)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 10)
                cnvasShield.Tag = Charge.HonourableOrdinaries.Cross
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf SetHonourableOrdinary
                AddHandler cnvasShield.MouseEnter, AddressOf SetHonourableOrdinaryHelpText
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Cross", dLabelTop, 10.0, 40.0))

                shdTemp.ClearCharges()
                ' Pile
                shdTemp.AddHonourableOrdinary(Charge.HonourableOrdinaries.Pile, -1)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 70)
                cnvasShield.Tag = Charge.HonourableOrdinaries.Pile
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf SetHonourableOrdinary
                AddHandler cnvasShield.MouseEnter, AddressOf SetHonourableOrdinaryHelpText
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Pile", dLabelTop, 70.0, 40.0))

                ' The title and details text are set per page inside each Case, so each page
                ' brings its own description.
                PopupTitle.Text = "Add a Charge / Honourable Ordinary"
                PopupItemDetails.Text = "Add an honourable ordinary. Move the cursor over a shield to see information about that ordinary. Click the shield to add that ordinary to your shield. Some honourable ordinaries can be placed over others, but most will replace the honourable ordinary already on the shield."

            ' Crosses page: four in the first row, four in the second and three in the third
            ' (Crosslet Fitched, Pommel, Calvary). Each cross is added in argent at
            ' DEFAULT_SHIELD_POS.
            Case 1 ' SubOrdinaries
                ' Crosses - Greek, Latin, Patriarchal, Maltese, Potent, Formy, Crosslet, Crosslet Fitchy,
                ' Pommel Calvary

                shdTemp.ClearCharges()
                ' Greek Cross
                shdTemp.AddSubOrdinary(Charge.SubOrdinaries.GreekCross, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                ' The argent cross is drawn on the sable field from setup.
                cnvasShield = SmallShield(shdTemp, dShieldTop, 10)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.GreekCross
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Argent
                ' This Tag carries the sub-ordinary type and tincture to ShowShieldPositions,
                ' which receives this canvas as sender.
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                ' Clicking a sub-ordinary sample goes on to ShowShieldPositions rather than adding
                ' the charge straight away as the honourable ordinaries do.
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Greek", dLabelTop, 10.0, 40.0))

                shdTemp.ClearCharges()
                ' Latin Cross
                shdTemp.AddSubOrdinary(Charge.SubOrdinaries.LatinCross, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 70)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.LatinCross
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Argent
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Latin", dLabelTop, 70.0, 40.0))

                shdTemp.ClearCharges()
                ' Patriarchal Cross
                shdTemp.AddSubOrdinary(Charge.SubOrdinaries.PatriarchalCross, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 130)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.PatriarchalCross
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Argent
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Patriarcal", dLabelTop, 130.0, 40.0))

                shdTemp.ClearCharges()
                ' Pointed Cross
                shdTemp.AddSubOrdinary(Charge.SubOrdinaries.PointedCross, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 190)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.PointedCross
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Argent
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Pointed", dLabelTop, 190.0, 40.0))

                ' First row break on this page: the Maltese, Potent, Formy and Crosslet samples
                ' sit at top 80.
                dShieldTop += 80
                dLabelTop += 80

                shdTemp.ClearCharges()
                ' Maltese Cross
                shdTemp.AddSubOrdinary(Charge.SubOrdinaries.MalteseCross, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 10)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.MalteseCross
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Argent
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Maltese", dLabelTop, 10.0, 40.0))

                shdTemp.ClearCharges()
                ' Cross Potent
                shdTemp.AddSubOrdinary(Charge.SubOrdinaries.CrossPotent, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 70)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.CrossPotent
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Argent
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Potent", dLabelTop, 70.0, 40.0))

                shdTemp.ClearCharges()
                ' Cross Formy
                shdTemp.AddSubOrdinary(Charge.SubOrdinaries.CrossFormy, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 130)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.CrossFormy
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Argent
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Formy", dLabelTop, 130.0, 40.0))

                shdTemp.ClearCharges()
                ' Crosslet
                shdTemp.AddSubOrdinary(Charge.SubOrdinaries.CrossCrosslet, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 190)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.CrossCrosslet
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Argent
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Crosslet", dLabelTop, 190.0, 40.0))

                ' Second row break, immediately followed by the ClearCharges for the Crosslet
                ' Fitched sample. That sample opens the third row at top 160, left 10.
                dShieldTop += 80
                dLabelTop += 80
                shdTemp.ClearCharges()
                ' Crosslet Fitched
                shdTemp.AddSubOrdinary(Charge.SubOrdinaries.CrossCrossletFitched, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 10)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.CrossCrossletFitched
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Argent
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Crosslet", dLabelTop, 10.0, 40.0))
                ' The second line of this label is placed 10 below the first. With labels at 205,
                ' the two lines sit at 205 and 215.
                IconArea.Children.Add(tbCentredText("Fitched", dLabelTop + 10, 10.0, 40.0))

                shdTemp.ClearCharges()
                ' Pommel
                shdTemp.AddSubOrdinary(Charge.SubOrdinaries.CrossPommel, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 70)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.CrossPommel
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Argent
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Pommel", dLabelTop, 70.0, 40.0))

                shdTemp.ClearCharges()
                ' Calvary
                shdTemp.AddSubOrdinary(Charge.SubOrdinaries.CrossCalvary, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                cnvasShield = SmallShield(shdTemp, dShieldTop, 130)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.CrossCalvary
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Argent
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Calvary", dLabelTop, 130.0, 40.0))

                PopupTitle.Text = "Add a Charge / Sub-ordinary / Crosses"
                PopupItemDetails.Text = "Add a cross shaped sub-ordinary to your shield. Click the shield to add that ordinary to your shield. Some ordinaries can be placed over other sub-ordinaries, but some will replace the sub-ordinary already on the shield."

            ' Roundels page: every sample adds the same Roundel sub-ordinary, except the last,
            ' which adds Fountain. The name of each roundel depends only on the tincture written
            ' into its fill after it is added.
            Case 2 'Roundels

                ' Bezant, Plate, Torteau, Hurt, Pellet, Pomme, Golpe, Fountain
                shdTemp.ClearCharges()
                ' Bezant
                iSelected = shdTemp.AddSubOrdinary(Charge.SubOrdinaries.Roundel, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                ' AddSubOrdinary always adds the roundel in argent, and this line then overwrites
                ' the first tincture of its Fill1. For example, the Bezant's charge is added as
                ' argent and becomes gold here.
                shdTemp.GetCharge(iSelected).Fill1.TinctureValue1 = ChargeFill.BaseTinctures.Gold
                cnvasShield = SmallShield(shdTemp, dShieldTop, 10)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.Roundel
                ' The tincture in the tag matches the one just painted, so a click passes on the
                ' roundel's colour as well as its type.
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Gold
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Bezant", dLabelTop, 10.0, 40.0))

                shdTemp.ClearCharges()
                ' Plate
                iSelected = shdTemp.AddSubOrdinary(Charge.SubOrdinaries.Roundel, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                ' For the Plate the overwrite writes argent again, the same tincture it was added
                ' with. The block keeps the same shape as the other roundels.
                shdTemp.GetCharge(iSelected).Fill1.TinctureValue1 = ChargeFill.BaseTinctures.Argent
                cnvasShield = SmallShield(shdTemp, dShieldTop, 70)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.Roundel
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Argent
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Plate", dLabelTop, 70.0, 40.0))

                shdTemp.ClearCharges()
                ' Torteau
                iSelected = shdTemp.AddSubOrdinary(Charge.SubOrdinaries.Roundel, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                shdTemp.GetCharge(iSelected).Fill1.TinctureValue1 = ChargeFill.BaseTinctures.Gules
                cnvasShield = SmallShield(shdTemp, dShieldTop, 130)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.Roundel
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Gules
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Torteau", dLabelTop, 130.0, 40.0))

                shdTemp.ClearCharges()
                ' Hurt
                iSelected = shdTemp.AddSubOrdinary(Charge.SubOrdinaries.Roundel, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                shdTemp.GetCharge(iSelected).Fill1.TinctureValue1 = ChargeFill.BaseTinctures.Azure
                cnvasShield = SmallShield(shdTemp, dShieldTop, 190)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.Roundel
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Azure
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Hurt", dLabelTop, 190.0, 40.0))

                ' Row break: Pomme, Pellet, Golpe and Fountain fill the second row at top 80.
                dShieldTop += 80
                dLabelTop += 80

                shdTemp.ClearCharges()
                ' Pomme
                iSelected = shdTemp.AddSubOrdinary(Charge.SubOrdinaries.Roundel, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                shdTemp.GetCharge(iSelected).Fill1.TinctureValue1 = ChargeFill.BaseTinctures.Vert
                cnvasShield = SmallShield(shdTemp, dShieldTop, 10)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.Roundel
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Vert
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Pomme", dLabelTop, 10.0, 40.0))

                ' Entry 1 has been sable since setup, and the Pellet is a sable roundel. The next
                ' line turns entry 1 gules for this sample only, so the sable disc shows against a
                ' coloured field.
                shdTemp.ClearCharges()
                ' Pellet
                shdTemp(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Gules, ChargeFill.BaseTinctures.Sable)
                iSelected = shdTemp.AddSubOrdinary(Charge.SubOrdinaries.Roundel, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                shdTemp.GetCharge(iSelected).Fill1.TinctureValue1 = ChargeFill.BaseTinctures.Sable
                cnvasShield = SmallShield(shdTemp, dShieldTop, 70)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.Roundel
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Sable
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Pellet", dLabelTop, 70.0, 40.0))

                ' Entry 1 goes back to sable here for the purpure Golpe. It then stays sable for
                ' the Fountain sample that follows.
                shdTemp.ClearCharges()
                ' Golpe
                shdTemp(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Sable, ChargeFill.BaseTinctures.Sable)
                iSelected = shdTemp.AddSubOrdinary(Charge.SubOrdinaries.Roundel, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                shdTemp.GetCharge(iSelected).Fill1.TinctureValue1 = ChargeFill.BaseTinctures.Purpure
                cnvasShield = SmallShield(shdTemp, dShieldTop, 130)
                subOrdInfo.subOrdType = Charge.SubOrdinaries.Roundel
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Purpure
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Golpe", dLabelTop, 130.0, 40.0))

                ' Last sample of the page. Its charges are not cleared afterwards, since shdTemp
                ' is not used again.
                shdTemp.ClearCharges()
                ' Fountain
                iSelected = shdTemp.AddSubOrdinary(Charge.SubOrdinaries.Fountain, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                ' Fountain is its own sub-ordinary type, not a recoloured Roundel. The tincture
                ' written here is argent, the same one it was added with.
                shdTemp.GetCharge(iSelected).Fill1.TinctureValue1 = ChargeFill.BaseTinctures.Argent
                cnvasShield = SmallShield(shdTemp, dShieldTop, 190)
                ' The tag must name Fountain rather than Roundel, so that ShowShieldPositions
                ' receives the type this sample actually draws.
                subOrdInfo.subOrdType = Charge.SubOrdinaries.Fountain
                subOrdInfo.tincture = ChargeFill.BaseTinctures.Argent
                cnvasShield.Tag = subOrdInfo
                cnvasShield.Cursor = Cursors.Hand
                AddHandler cnvasShield.MouseLeftButtonUp, AddressOf ShowShieldPositions
                IconArea.Children.Add(cnvasShield)
                IconArea.Children.Add(tbCentredText("Fountain", dLabelTop, 190.0, 40.0))

                ' The details text explains that roundel names change with colour, matching the
                ' way the samples above differ only in tincture.
                PopupTitle.Text = "Add a Charge / Sub-ordinary / Roundels"
                PopupItemDetails.Text = "Add a disk shaped sub-ordinary to your shield. Click the shield to add that ordinary to your shield. The name of the roundels change depending on the colour chosen."

        End Select

        ' The popup page id is set to 1 before ShowChargeOptions runs, whatever
        ' m_iChargesPageNumber was.
        m_iPopupPageID = 1
        ' Runs after DisableAllOptions and after IconArea has been filled, so it acts on the
        ' finished grid of samples.
        ShowChargeOptions()
        ' The popup is made visible last, only after its title, text and samples are all in place.
        Popup1.Visibility = Windows.Visibility.Visible


    End Sub



End Class
