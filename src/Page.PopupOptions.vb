' Builds the popups of clickable shield thumbnails through which the user picks a division of the
' field or a group of charges, and handles deleting the selected charge. Each thumbnail is a
' canvas from SmallShield, drawn from one scratch Shield whose fills are set once and whose
' division or charges change between thumbnails. The option a thumbnail stands for is stored in
' its canvas Tag, and the click and mouse-enter handlers read it back from the sender. The tool
' handlers return early while m_bScreenDisabled is set and reset a page counter before opening a
' popup. Which options appear depends on m_iShieldMode.
Imports System.Math
Imports System.Windows
Imports System.Windows.Browser
Imports System.Windows.Controls
Imports System.Windows.Input

Partial Public Class Page

    Inherits UserControl

#Region "Screen Drawing Methods"

#Region "Option to set division of field: lines, tinctures, and button"

    ''' <summary>
    ''' Rebuilds IconArea with one thumbnail per field division and then shows Popup1. One scratch
    ''' LHshield is reused throughout: its fills are set once, and only DivisionOfField changes
    ''' before each SmallShield call, so every thumbnail shows the same tinctures under a different
    ''' division. The result is eight thumbnails in two rows of four, or twelve in three rows when
    ''' the design mode allows the extra row.
    ''' </summary>
    Private Sub ShowPopupDivOfField()

        'Draw small thumbnails of the different options to divide the field
        'This includes: No division, per bend, per bend sinister
        '              per fess, per pale, quarterly
        Dim LHshield As New Shield  'Thumbnail setup lets you change the screen size easily
        ' Row and label tops are kept in variables so that starting a new row only means moving
        ' both by the same step.
        Dim SmallShieldTop As Double = 10
        Dim TextTop As Double = SmallShieldTop + 50
        Dim cnvSmallShield As Canvas

        DisableAllOptions()

        ' The fills are set here once and shared by every thumbnail below, because only
        ' DivisionOfField is changed from one option to the next.
        LHshield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Sable, ChargeFill.BaseTinctures.Sable)
        LHshield(2).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Gules, ChargeFill.BaseTinctures.Sable)
        LHshield(3).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Azure, ChargeFill.BaseTinctures.Sable)

        ' The right-hand option area is hidden for this popup; ShowChargeOptions is where it is
        ' made visible again.
        RHOptionArea.Visibility = Windows.Visibility.Collapsed
        ' Cleared before anything is added, otherwise reopening the popup would stack a second set
        ' of thumbnails on top of the first.
        IconArea.Children.Clear()

        'No Division of the Field
        LHshield.DivisionOfField = Shield.FieldDivisions.None
        ' Thumbnails sit in rows 90 apart, with lefts at 10, 70, 130 and 190 (60 apart). Labels
        ' start 50 below the shield and 5 or 10 further left.
        cnvSmallShield = SmallShield(LHshield, SmallShieldTop, 10)
        ' The Tag holds the enum value itself, and it is the only way both handlers learn which
        ' division was clicked or hovered. Every later thumbnail repeats these same five steps
        ' with its own value and position.
        cnvSmallShield.Tag = Shield.FieldDivisions.None
        cnvSmallShield.Cursor = Cursors.Hand
        ' A click applies the division, while mouse entry only rewrites the help text. With no
        ' leave handler, the last hovered description stays shown until another thumbnail is
        ' entered.
        AddHandler cnvSmallShield.MouseLeftButtonUp, AddressOf SetFieldDivision
        AddHandler cnvSmallShield.MouseEnter, AddressOf SetDivisionHelpText
        IconArea.Children.Add(cnvSmallShield)
        IconArea.Children.Add(tbCentredText("None", TextTop, 5, 40))

        'Per Bend Division of the Field
        LHshield.DivisionOfField = Shield.FieldDivisions.PerBend
        cnvSmallShield = SmallShield(LHshield, SmallShieldTop, 70)
        cnvSmallShield.Tag = Shield.FieldDivisions.PerBend
        cnvSmallShield.Cursor = Cursors.Hand
        AddHandler cnvSmallShield.MouseLeftButtonUp, AddressOf SetFieldDivision
        AddHandler cnvSmallShield.MouseEnter, AddressOf SetDivisionHelpText
        IconArea.Children.Add(cnvSmallShield)
        IconArea.Children.Add(tbCentredText("Per Bend", TextTop, 60, 40))


        'Per Bend Sinister Division of the Field
        LHshield.DivisionOfField = Shield.FieldDivisions.PerBendSinister
        cnvSmallShield = SmallShield(LHshield, SmallShieldTop, 130)
        cnvSmallShield.Tag = Shield.FieldDivisions.PerBendSinister
        cnvSmallShield.Cursor = Cursors.Hand
        AddHandler cnvSmallShield.MouseLeftButtonUp, AddressOf SetFieldDivision
        AddHandler cnvSmallShield.MouseEnter, AddressOf SetDivisionHelpText
        IconArea.Children.Add(cnvSmallShield)
        ' Two-word names are split over two text blocks. The second block is shifted 15 down.
        IconArea.Children.Add(tbCentredText("Per Bend", TextTop, 120, 40))
        IconArea.Children.Add(tbCentredText("Sinister", TextTop + 15, 120, 40))

        'Per Pale Division of the Field
        LHshield.DivisionOfField = Shield.FieldDivisions.PerPale
        cnvSmallShield = SmallShield(LHshield, SmallShieldTop, 190)
        cnvSmallShield.Tag = Shield.FieldDivisions.PerPale
        cnvSmallShield.Cursor = Cursors.Hand
        AddHandler cnvSmallShield.MouseLeftButtonUp, AddressOf SetFieldDivision
        AddHandler cnvSmallShield.MouseEnter, AddressOf SetDivisionHelpText
        IconArea.Children.Add(cnvSmallShield)
        IconArea.Children.Add(tbCentredText("Per Pale", TextTop, 180, 40))

        ' Moves to the second row: 10 to 100 for shields and 60 to 150 for labels.
        SmallShieldTop += 90
        TextTop += 90

        'Per Fess Division of the Field
        LHshield.DivisionOfField = Shield.FieldDivisions.PerFess
        cnvSmallShield = SmallShield(LHshield, SmallShieldTop, 10)
        cnvSmallShield.Tag = Shield.FieldDivisions.PerFess
        cnvSmallShield.Cursor = Cursors.Hand
        AddHandler cnvSmallShield.MouseLeftButtonUp, AddressOf SetFieldDivision
        AddHandler cnvSmallShield.MouseEnter, AddressOf SetDivisionHelpText
        IconArea.Children.Add(cnvSmallShield)
        IconArea.Children.Add(tbCentredText("Per Fess", TextTop, 5, 40))

        'Quarterly Division of the Field
        LHshield.DivisionOfField = Shield.FieldDivisions.Quarterly
        cnvSmallShield = SmallShield(LHshield, SmallShieldTop, 70)
        cnvSmallShield.Tag = Shield.FieldDivisions.Quarterly
        cnvSmallShield.Cursor = Cursors.Hand
        AddHandler cnvSmallShield.MouseLeftButtonUp, AddressOf SetFieldDivision
        AddHandler cnvSmallShield.MouseEnter, AddressOf SetDivisionHelpText
        IconArea.Children.Add(cnvSmallShield)
        ' The Quarterly option carries both of its names, Per Cross above Quarterly, using the
        ' same two-block split.
        IconArea.Children.Add(tbCentredText("Per Cross", TextTop, 60, 40))
        IconArea.Children.Add(tbCentredText("Quarterly", TextTop + 15, 60, 40))

        'Per Cheveron Division of the Field
        LHshield.DivisionOfField = Shield.FieldDivisions.PerCheveron
        cnvSmallShield = SmallShield(LHshield, SmallShieldTop, 130)
        cnvSmallShield.Tag = Shield.FieldDivisions.PerCheveron
        cnvSmallShield.Cursor = Cursors.Hand
        AddHandler cnvSmallShield.MouseLeftButtonUp, AddressOf SetFieldDivision
        AddHandler cnvSmallShield.MouseEnter, AddressOf SetDivisionHelpText
        IconArea.Children.Add(cnvSmallShield)
        IconArea.Children.Add(tbCentredText("Per", TextTop, 120, 40))
        IconArea.Children.Add(tbCentredText("Cheveron", TextTop + 15, 120, 40))

        'Per Saltire Division of the Field
        LHshield.DivisionOfField = Shield.FieldDivisions.PerSaltire
        cnvSmallShield = SmallShield(LHshield, SmallShieldTop, 190)
        cnvSmallShield.Tag = Shield.FieldDivisions.PerSaltire
        cnvSmallShield.Cursor = Cursors.Hand
        AddHandler cnvSmallShield.MouseLeftButtonUp, AddressOf SetFieldDivision
        AddHandler cnvSmallShield.MouseEnter, AddressOf SetDivisionHelpText
        IconArea.Children.Add(cnvSmallShield)
        IconArea.Children.Add(tbCentredText("Per Saltire", TextTop, 180, 40))

        ' The third row (Barry, Gyronny, Paly, Bendy) appears only when m_iShieldMode is above
        ' 2. Lower modes get eight options.
        If m_iShieldMode > utils.ShieldDesignMode.DivOfField Then
            SmallShieldTop += 90
            TextTop += 90

            'Barry Division of the Field
            LHshield.DivisionOfField = Shield.FieldDivisions.Barry
            cnvSmallShield = SmallShield(LHshield, SmallShieldTop, 10)
            cnvSmallShield.Tag = Shield.FieldDivisions.Barry
            cnvSmallShield.Cursor = Cursors.Hand
            AddHandler cnvSmallShield.MouseLeftButtonUp, AddressOf SetFieldDivision
            AddHandler cnvSmallShield.MouseEnter, AddressOf SetDivisionHelpText
            IconArea.Children.Add(cnvSmallShield)
            IconArea.Children.Add(tbCentredText("Barry", TextTop, 5, 40))

            'Per Gyronny Division of the Field
            LHshield.DivisionOfField = Shield.FieldDivisions.Gyronny
            cnvSmallShield = SmallShield(LHshield, SmallShieldTop, 70)
            cnvSmallShield.Tag = Shield.FieldDivisions.Gyronny
            cnvSmallShield.Cursor = Cursors.Hand
            AddHandler cnvSmallShield.MouseLeftButtonUp, AddressOf SetFieldDivision
            AddHandler cnvSmallShield.MouseEnter, AddressOf SetDivisionHelpText
            IconArea.Children.Add(cnvSmallShield)
            IconArea.Children.Add(tbCentredText("Gyronny", TextTop, 60, 40))

            'Paly Division of the Field
            LHshield.DivisionOfField = Shield.FieldDivisions.Paly
            cnvSmallShield = SmallShield(LHshield, SmallShieldTop, 130)
            cnvSmallShield.Tag = Shield.FieldDivisions.Paly
            cnvSmallShield.Cursor = Cursors.Hand
            AddHandler cnvSmallShield.MouseLeftButtonUp, AddressOf SetFieldDivision
            AddHandler cnvSmallShield.MouseEnter, AddressOf SetDivisionHelpText
            IconArea.Children.Add(cnvSmallShield)
            IconArea.Children.Add(tbCentredText("Paly", TextTop, 130, 40))

            'Bendy Division of the Field
            LHshield.DivisionOfField = Shield.FieldDivisions.Bendy
            cnvSmallShield = SmallShield(LHshield, SmallShieldTop, 190)
            cnvSmallShield.Tag = Shield.FieldDivisions.Bendy
            cnvSmallShield.Cursor = Cursors.Hand
            AddHandler cnvSmallShield.MouseLeftButtonUp, AddressOf SetFieldDivision
            AddHandler cnvSmallShield.MouseEnter, AddressOf SetDivisionHelpText
            IconArea.Children.Add(cnvSmallShield)
            IconArea.Children.Add(tbCentredText("Bendy", TextTop, 190, 40))
        End If

        ' Title and instructions are written only after the thumbnails are built, and Popup1
        ' becomes visible last, once the icon area is complete. Hovering a thumbnail then replaces
        ' this instruction text.
        PopupTitle.Text = "Division of Field"
        PopupItemDetails.Text = "Select a division from the options shown to the left. For more information " & _
                                    "about each division move the mouse pointer over a shield. Click the shield to use " & _
                                    "the division on your shield. The previous selected division will be removed."
        Popup1.Visibility = Windows.Visibility.Visible
    End Sub

    ''' <summary>
    ''' MouseEnter handler for the division thumbnails. The sender must be a Canvas, because CType
    ''' throws for any other type. Its Tag must hold a FieldDivisions value, as ShowPopupDivOfField
    ''' stores there. Values with no case of their own get the general prompt from Case Else.
    ''' </summary>
    Public Sub SetDivisionHelpText(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim thisSender As Canvas = CType(sender, Canvas)
        ' Tag is an Object, and it is converted to the enum implicitly here; the cases below match
        ' on that converted value.
        Dim this As Shield.FieldDivisions = thisSender.Tag

        Select Case this
            Case Shield.FieldDivisions.None
                PopupItemDetails.Text = "Select this option to remove the division from the shield."
            Case Shield.FieldDivisions.PerBend
                PopupItemDetails.Text = "Per Bend: A diagonal division starting at dexter chief and ending " & _
                                        "at sinister base."
            Case Shield.FieldDivisions.PerBendSinister
                PopupItemDetails.Text = "Per Bend Sinister: The opposite of per bend. A diagonal division starting " & _
                                        "at sinister chief and ending at dexter base."
            Case Shield.FieldDivisions.PerCheveron
                PopupItemDetails.Text = "Per Cheveron: An inverted 'v' shape cut at the base of the shield."
            Case Shield.FieldDivisions.PerFess
                PopupItemDetails.Text = "Per Fess: A simple division dividing the shield horizontally at " & _
                                        "the centre or fess point."
            Case Shield.FieldDivisions.PerPale
                PopupItemDetails.Text = "Per Pale: A simple division dividing the shield vertically at the center."
            Case Shield.FieldDivisions.PerPall
                PopupItemDetails.Text = "Per Cheveron: Not implemented."
            Case Shield.FieldDivisions.PerSaltire
                PopupItemDetails.Text = "Per Saltire: A combination of per bend and per bend sinister. This " & _
                                        "division creates four areas on the shield."
            Case Shield.FieldDivisions.Quarterly
                PopupItemDetails.Text = "Per Cross or Quarterly: A combination of per fess and per pale. This " & _
                                        "division creates four areas on the shield."
            Case Shield.FieldDivisions.Barry
                PopupItemDetails.Text = "Barry: An even number of bands shown horizontally on the shield. Normally six " & _
                        "but can be more if specified."
            Case Else
                PopupItemDetails.Text = "Select a shield to change the division of the field."
        End Select
    End Sub

#End Region

#Region "Option to set honorable ordinaries to the shield"

    ''' <summary>
    ''' Works like SetDivisionHelpText, but any canvas it is hooked to must carry a
    ''' Charge.HonourableOrdinaries value in its Tag. A sender that is not a Canvas makes CType
    ''' throw.
    ''' </summary>
    Public Sub SetHonourableOrdinaryHelpText(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim thisSender As Canvas = CType(sender, Canvas)
        Dim this As Charge.HonourableOrdinaries = thisSender.Tag

        Select Case this
            Case Charge.HonourableOrdinaries.Bend
                PopupItemDetails.Text = "The Bend: A diagonal line from dexter chief to sinister base. The " & _
                        "line is normally a fifth of the width of the shield, but increases to a third when " & _
                        "charges are placed upon it."
            Case Charge.HonourableOrdinaries.BendSinister
                PopupItemDetails.Text = "The Bend Sinister: A diagonal line from sinister chief to dexter " & _
                        "base. The line is normally a fifth of the width of the shield, but increases to a " & _
                        "third when charges are placed upon it."
            Case Charge.HonourableOrdinaries.Cheveron
                PopupItemDetails.Text = "The Cheveron: An inverted 'V' shape."
            Case Charge.HonourableOrdinaries.Chief
                PopupItemDetails.Text = "The Chief: The chief always appears at the top of the shield and " & _
                        "is a third of the shield's height."
            Case Charge.HonourableOrdinaries.Cross
                PopupItemDetails.Text = "The Cross: The cross is one fifth of the shield's width and height."
            Case Charge.HonourableOrdinaries.Fess
                PopupItemDetails.Text = "The Fess: The fess is placed at the centre of the shield and is a " & _
                        "third of its height."
            Case Charge.HonourableOrdinaries.Pale
                PopupItemDetails.Text = "The Pale: The pale is placed at the centre of the shield and is a " & _
                        "third of its width."
            Case Charge.HonourableOrdinaries.Pile
                PopupItemDetails.Text = "The Pile: The pile is 'V' shaped starting from the top of the shield " & _
                        "(chief). The end point can vary."
            Case Charge.HonourableOrdinaries.Quarter
                PopupItemDetails.Text = "The Quarter: This honourable ordinary appears at the top left " & _
                        "(dexter chief) of the shield and is half its width and half its height."
            Case Charge.HonourableOrdinaries.Saltire
                PopupItemDetails.Text = "The Saltire: This diagonal cross is recognisable as the Scottish flag " & _
                        "which is called the Saltire."
            Case Else
                PopupItemDetails.Text = "Select a shield to add an honourable ordinary."
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' The charge is flagged as deleted rather than taken out of m_theShield, and TidyShield runs
    ''' straight after on the shield. Nothing is redrawn here; callers such as DeleteSelectedItem do
    ''' that themselves.
    ''' </summary>
    Private Sub DeleteCharge(ByVal v_iCharge As Integer)

        Dim curCharge As Charge = m_theShield.GetCharge(v_iCharge)
        curCharge.Deleted = True
        TidyShield()
    End Sub

    Private Sub DeleteSelectedItem(ByVal sender As System.Object, ByVal e As RoutedEventArgs)
        ' Like the tool handlers, this does nothing while the screen is disabled.
        If m_bScreenDisabled = True Then Exit Sub

        ' Only a selected charge can be deleted. With the division of the field or any other area
        ' type selected, the call has no effect.
        If m_selectedScreenItem.areaType = utils.ScreenAreaTypes.Charge Then
            DeleteCharge(m_selectedScreenItem.itemNum)
            ' ChangeMade and DrawMainShield run after the flag is set, so the redraw already
            ' reflects the deletion.
            ChangeMade()
            DrawMainShield()
            ' The selection moves to the division of the field, item 1, because the old item
            ' number refers to the charge that was just flagged. ShowSelection then shows that new
            ' target.
            m_selectedScreenItem.areaType = utils.ScreenAreaTypes.DivisionOfField
            m_selectedScreenItem.itemNum = 1
            ShowSelection()
        End If

    End Sub

    ''' <summary>
    ''' The "Set Field Division" tool opens the division popup, page 0 of MoreOrdinaries_Click.
    ''' </summary>
    Private Sub AddFieldDiv_handler(ByVal sender As System.Object, ByVal e As RoutedEventArgs)
        If m_bScreenDisabled = True Then Exit Sub

        ' The page is reset to 0 before the popup is built, so it always opens on the division
        ' page however it was last left.
        m_iPopupPageID = 0
        ShowPopupDivOfField()

    End Sub

    ''' <summary>
    ''' The "Add A Charge" tool opens the charge popup on its first page, the honourable ordinaries.
    ''' </summary>
    Private Sub AddOrdinary_handler(ByVal sender As System.Object, ByVal e As RoutedEventArgs)
        If m_bScreenDisabled = True Then Exit Sub

        ' Resetting the page number first makes the charge popup open on its first page, the
        ' honourable ordinaries, every time.
        m_iChargesPageNumber = 0
        ShowPopupOrdinaries()

    End Sub

#Region "Choose which charge to add to the shield"

    ''' <summary>
    ''' Fills ChargeOptions in the right-hand area with one thumbnail per charge group, each showing
    ''' a single sample charge on a plain field. The Tags are the strings "0", "1" and "2", which
    ''' ChangeChargeOptions receives through the clicked canvas. Below design mode 5 only the
    ''' honourable ordinaries group is shown, and crosses and roundels follow from mode 5 up. Unlike
    ''' the division popup, these thumbnails have no MouseEnter handler.
    ''' </summary>
    Private Sub ShowChargeOptions()

        Dim LHshield As New Shield  'Thumbnail setup lets you change the screen size easily
        ' The first shield starts at top 40 with its label 45 below it at 85. Later groups step
        ' down 90 and then 80, giving shields at 40, 130 and 210 and labels at 85, 175 and 255.
        Dim SmallShieldTop As Double = 40
        Dim TextTop As Double = SmallShieldTop + 45
        Dim SmallShieldLeft As Double = 45
        Dim cnvSmallShield As Canvas

        RHOptionArea.Visibility = Windows.Visibility.Visible
        LHshield(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Sable, ChargeFill.BaseTinctures.Sable)
        LHshield(2).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Gules, ChargeFill.BaseTinctures.Sable)
        LHshield.DivisionOfField = Shield.FieldDivisions.None
        ' Cleared first so that reopening the options does not add a second set of group
        ' thumbnails.
        ChargeOptions.Children.Clear()

        'Honourable Ordinaries - for simplicity bring up option menu once per charge group
        LHshield.AddHonourableOrdinary(Charge.HonourableOrdinaries.Pale, -1)

        cnvSmallShield = SmallShield(LHshield, SmallShieldTop, SmallShieldLeft)
        cnvSmallShield.Tag = "0"
        cnvSmallShield.Cursor = Cursors.Hand
        AddHandler cnvSmallShield.MouseLeftButtonUp, AddressOf ChangeChargeOptions
        ChargeOptions.Children.Add(cnvSmallShield)
        ' The two label lines here are only 10 apart, against 15 in the division popup. With
        ' SmallShieldLeft at 45, their lefts come to 35 and 36.
        ChargeOptions.Children.Add(tbCentredText("Honourable", TextTop, SmallShieldLeft - 10, 40))
        ChargeOptions.Children.Add(tbCentredText("Ordinaries", TextTop + 10, SmallShieldLeft - 9, 40))

        If m_iShieldMode < 5 Then           'Simple Designer only
            Exit Sub
        End If

        'Sub-Ordinaries - Make it easy to show 1 subordinary per screen option
        SmallShieldTop += 90
        ' The label stays 45 below its shield because both positions move by the same step.
        TextTop += 90
        ' Charges are cleared before each group so its thumbnail shows only that group's sample
        ' and not the charges added for earlier groups.
        LHshield.ClearCharges()

        LHshield.AddSubOrdinary(Charge.SubOrdinaries.GreekCross, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
        cnvSmallShield = SmallShield(LHshield, SmallShieldTop, SmallShieldLeft)
        cnvSmallShield.Tag = "1"
        cnvSmallShield.Cursor = Cursors.Hand
        AddHandler cnvSmallShield.MouseLeftButtonUp, AddressOf ChangeChargeOptions
        ChargeOptions.Children.Add(cnvSmallShield)
        ChargeOptions.Children.Add(tbCentredText("Crosses", TextTop, SmallShieldLeft - 2, 40))

        'Sub-Ordinaries - Make it easy to show 1 subordinary per screen option
        SmallShieldTop += 80
        TextTop += 80
        LHshield.ClearCharges()

        ' AddSubOrdinary returns the index of the new charge, and that index is then used to
        ' change the roundel's first tincture from Argent to Gold after it has been added.
        Dim iCharge As Integer = LHshield.AddSubOrdinary(Charge.SubOrdinaries.Roundel, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
        LHshield.GetCharge(iCharge).Fill1.TinctureValue1 = ChargeFill.BaseTinctures.Gold
        cnvSmallShield = SmallShield(LHshield, SmallShieldTop, SmallShieldLeft)
        cnvSmallShield.Tag = "2"
        cnvSmallShield.Cursor = Cursors.Hand
        AddHandler cnvSmallShield.MouseLeftButtonUp, AddressOf ChangeChargeOptions
        ChargeOptions.Children.Add(cnvSmallShield)
        ChargeOptions.Children.Add(tbCentredText("Roundels", TextTop, SmallShieldLeft - 4, 40))

    End Sub

#End Region

#End Region

End Class
