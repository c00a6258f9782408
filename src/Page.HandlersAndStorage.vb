' Handles the shield designer's button clicks and saves and loads the design. Click handlers read
' a tincture or charge choice from the clicked Canvas's Tag, update m_theShield and
' m_selectedScreenItem, then call ChangeMade and DrawMainShield so the edit is drawn and the host
' page is told of unsaved work. The panel handlers stack TinctureGrid, DivLineGrid and
' OptionsSelection by setting Canvas.Top: the chosen panel goes to 20 and the others to 460 or
' 485. GetShieldData and UnpackShieldData turn the shield into and out of a small XML string,
' which SaveCurrentShield and LoadShield keep in isolated storage under STORAGE_FILENAME.
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Media.Animation
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Windows
Imports System.Windows.Browser


Partial Public Class Page
    Inherits System.Windows.Controls.UserControl

    ' *************************************************************************************************
    ' ** Routine to delete overlapping subordinary charges when adding new subordinary charge
    ' *************************************************************************************************
    Private Sub DeleteOverlapSubOrdinaries(ByVal v_ishieldPos As Integer)
        Dim v_iNewSubOrdinary_index As Integer
        Dim v_iTmpSubOrdinary_index As Integer
        Dim v_iIndex As Integer
        Dim v_tempCharge As Charge
        Dim v_bOverlapFound As Boolean
        Dim v_item1_index As Integer
        Dim v_item2_index As Integer
        Dim v_xpos1 As Double
        Dim v_ypos1 As Double
        Dim v_xpos2 As Double
        Dim v_ypos2 As Double
        Dim v_item1_count As Integer
        Dim v_item2_count As Integer

        If m_theShield.ChargeCount > 0 Then
            ' Only the position group of the new subordinary is checked. With no charges, or if
            ' LocateChargePosItem cannot find v_ishieldPos and returns -1, nothing is removed.
            v_iNewSubOrdinary_index = LocateChargePosItem(v_ishieldPos)
            If v_iNewSubOrdinary_index <> -1 Then

                ' check if new sub ordinary overlaps an existing sub ordinary position
                For v_iIndex = 0 To m_theShield.ChargeCount - 1
                    v_tempCharge = m_theShield.GetCharge(v_iIndex)
                    ' Only subordinaries not flagged Deleted are candidates. An existing one at
                    ' the very same position has distance zero, so it is always replaced.
                    If v_tempCharge.Type = Charge.ChargeType.SubOrdinary And Not v_tempCharge.Deleted Then
                        v_iTmpSubOrdinary_index = LocateChargePosItem(v_tempCharge.Position)
                        If v_iTmpSubOrdinary_index <> -1 Then
                            ' Groups are compared only when both have the same OnHonourableOrd
                            ' value, so a position on an honourable ordinary never clashes with
                            ' one on the open field.
                            If m_oaChargePosGroups(v_iNewSubOrdinary_index).OnHonourableOrd = m_oaChargePosGroups(v_iTmpSubOrdinary_index).OnHonourableOrd Then
                                ' positions are "suitable"
                                v_bOverlapFound = False
                                ' check co-ordinates for overlapping positions
                                v_item1_count = m_oaChargePosGroups(v_iNewSubOrdinary_index).Count
                                ' Group items are indexed from 1 to Count. Every pair of points is
                                ' tested, and the loops do not stop early once the flag is set.
                                For v_item1_index = 1 To v_item1_count
                                    v_xpos1 = m_oaChargePosGroups(v_iNewSubOrdinary_index)(v_item1_index).PosX
                                    v_ypos1 = m_oaChargePosGroups(v_iNewSubOrdinary_index)(v_item1_index).PosY
                                    ' A PosY of -1 is treated as 50 for this test, and the other
                                    ' group below uses the same substitution.
                                    If v_ypos1 = -1 Then
                                        v_ypos1 = 50
                                    End If
                                    v_item2_count = m_oaChargePosGroups(v_iTmpSubOrdinary_index).Count
                                    For v_item2_index = 1 To v_item2_count
                                        v_xpos2 = m_oaChargePosGroups(v_iTmpSubOrdinary_index)(v_item2_index).PosX
                                        v_ypos2 = m_oaChargePosGroups(v_iTmpSubOrdinary_index)(v_item2_index).PosY
                                        If v_ypos2 = -1 Then
                                            v_ypos2 = 50
                                        End If
                                        ' Points overlap when both axes differ by less than 20.
                                        ' Example: new point (30, -1) becomes (30, 50), and
                                        ' against an existing (40, 45) the gaps are 10 and 5, so
                                        ' that charge is deleted. Against (55, 50) the x gap is 25
                                        ' and both charges stay.
                                        If Math.Abs(v_xpos1 - v_xpos2) < 20 And Math.Abs(v_ypos1 - v_ypos2) < 20 Then
                                            v_bOverlapFound = True
                                        End If
                                    Next v_item2_index
                                Next v_item1_index
                                If v_bOverlapFound Then
                                    DeleteCharge(v_iIndex)
                                End If
                            End If
                        End If
                    End If
                Next v_iIndex
            End If
        End If
    End Sub

    Public Sub SetSubOrdinary(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim thisbutton As Canvas = CType(sender, Canvas)
        ' The clicked Canvas carries a SubOrdinaryInfo in its Tag with the type, shield position
        ' and tincture to use.
        Dim thisitem As SubOrdinaryInfo = CType(thisbutton.Tag, SubOrdinaryInfo)
        Dim subOrdinarytype As Charge.SubOrdinaries = thisitem.subOrdType
        Dim shieldpos As Integer = thisitem.shieldPos

        ' Overlaps are cleared before the new charge is added, so the new charge is not compared
        ' with itself and deleted.
        DeleteOverlapSubOrdinaries(shieldpos)

        m_selectedScreenItem.areaType = utils.ScreenAreaTypes.Charge
        m_selectedScreenItem.fillNum = 1
        ' The charge is created with Argent and then given the tincture from the Tag. The returned
        ' index becomes the selected item, so ShowSelection works on the new charge.
        m_selectedScreenItem.itemNum = m_theShield.AddSubOrdinary(subOrdinarytype, shieldpos, -1, ChargeFill.BaseTinctures.Argent)
        m_theShield.GetCharge(m_selectedScreenItem.itemNum).Fill1.TinctureValue1 = thisitem.tincture

        ' Both popups are collapsed here, while SetHonourableOrdinary collapses only Popup1.
        Popup1.Visibility = Windows.Visibility.Collapsed
        Popup2.Visibility = Windows.Visibility.Collapsed

        ChangeMade()
        DrawMainShield()
        ShowSelection()
        EnableAllOptions()

    End Sub

    Public Sub SetHonourableOrdinary(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim thisbutton As Canvas = CType(sender, Canvas)
        ' The Tag holds the ordinary as a plain Integer, which is cast to the enum.
        Dim honOrd As Charge.HonourableOrdinaries = CType(thisbutton.Tag, Integer)
        Dim index As Integer
        Dim tempCharge As Charge

        'first delete any other honourable ordinaries
        For index = 0 To m_theShield.ChargeCount - 1
            tempCharge = m_theShield.GetCharge(index)
            If tempCharge.Type = Charge.ChargeType.HonourableOrdinary And Not tempCharge.Deleted Then
                DeleteCharge(index)
            End If
        Next

        m_selectedScreenItem.areaType = utils.ScreenAreaTypes.Charge
        m_selectedScreenItem.fillNum = 1
        m_selectedScreenItem.itemNum = m_theShield.AddHonourableOrdinary(honOrd, -1)

        ' TidyShield runs after the add, so the new honourable ordinary is already on the shield
        ' when it runs.
        TidyShield()

        Popup1.Visibility = Windows.Visibility.Collapsed

        ChangeMade()
        DrawMainShield()
        ShowSelection()
        EnableAllOptions()

    End Sub


    Public Sub SetItemArea2Colour(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim thisbutton As Canvas = CType(sender, Canvas)
        ' The Tag is an Integer naming one tincture, so the fill becomes a plain Tincture fill.
        Dim v_iColour As ChargeFill.BaseTinctures = CType(thisbutton.Tag, Integer)
        Dim v_chargefill As ChargeFill

        v_chargefill = New ChargeFill
        v_chargefill.FillType = ChargeFill.FillTypes.Tincture
        v_chargefill.TinctureValue1 = v_iColour
        ' itemNum is overwritten with 2 before SetScreenItemColour, which reads the shared
        ' m_selectedScreenItem. The earlier itemNum is not restored.
        m_selectedScreenItem.itemNum = 2
        SetScreenItemColour(v_chargefill)

        ChangeMade()
        DrawMainShield()

    End Sub

    Public Sub SetItemArea1Colour(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim thisbutton As Canvas = CType(sender, Canvas)
        Dim v_iColour As ChargeFill.BaseTinctures = CType(thisbutton.Tag, Integer)
        Dim v_chargefill As ChargeFill

        v_chargefill = New ChargeFill
        v_chargefill.FillType = ChargeFill.FillTypes.Tincture
        v_chargefill.TinctureValue1 = v_iColour
        ' Same as the area 2 handler, but itemNum is set to 1, and the previous selection index is
        ' lost.
        m_selectedScreenItem.itemNum = 1
        SetScreenItemColour(v_chargefill)

        ChangeMade()
        DrawMainShield()

    End Sub

    Public Sub SetMasonedColour(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim thisbutton As Canvas = CType(sender, Canvas)
        Dim v_iColour As Integer = CType(thisbutton.Tag, Integer)
        Dim v_chargefill As ChargeFill
        ' The Tag packs two tinctures as first * 100 + second. Example: Tag 203 gives 203 / 100 =
        ' 2.03, which CInt makes 2, and 203 Mod 100 = 3.
        Dim v_tincture1 As ChargeFill.BaseTinctures = CType(CInt(v_iColour / 100), ChargeFill.BaseTinctures)
        Dim v_tincture2 As ChargeFill.BaseTinctures = CType(v_iColour Mod 100, ChargeFill.BaseTinctures)

        v_chargefill = New ChargeFill
        v_chargefill.FillType = ChargeFill.FillTypes.Masoned
        v_chargefill.TinctureValue1 = v_tincture1
        v_chargefill.TinctureValue2 = v_tincture2

        SetScreenItemColour(v_chargefill)

        ChangeMade()
        DrawMainShield()

    End Sub

    Public Sub SetChequyColour(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim thisbutton As Canvas = CType(sender, Canvas)
        Dim v_iColour As Integer = CType(thisbutton.Tag, Integer)
        Dim v_chargefill As ChargeFill
        ' Uses the same two-tincture Tag packing as SetMasonedColour, here building a Chequy fill.
        Dim v_tincture1 As ChargeFill.BaseTinctures = CType(CInt(v_iColour / 100), ChargeFill.BaseTinctures)
        Dim v_tincture2 As ChargeFill.BaseTinctures = CType(v_iColour Mod 100, ChargeFill.BaseTinctures)

        v_chargefill = New ChargeFill
        v_chargefill.FillType = ChargeFill.FillTypes.Chequy
        v_chargefill.TinctureValue1 = v_tincture1
        v_chargefill.TinctureValue2 = v_tincture2

        SetScreenItemColour(v_chargefill)

        ChangeMade()
        DrawMainShield()

    End Sub

    Public Sub SetItemAreaColour(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim thisbutton As Canvas = CType(sender, Canvas)
        Dim v_iColour As ChargeFill.BaseTinctures = CType(thisbutton.Tag, Integer)
        Dim v_chargefill As ChargeFill

        v_chargefill = New ChargeFill
        v_chargefill.FillType = ChargeFill.FillTypes.Tincture
        v_chargefill.TinctureValue1 = v_iColour
        ' Unlike the area 1 and area 2 handlers, this leaves itemNum as it is, so the colour goes
        ' to whichever item is currently selected.
        SetScreenItemColour(v_chargefill)

        ChangeMade()
        DrawMainShield()

    End Sub

    Private Sub ShowFirstOptions()
        ' The panel at Canvas.Top 20 is the one shown in full, and the others sit lower at 460 and
        ' 485.
        TinctureGrid.SetValue(Canvas.TopProperty, 20.0#)
        OptionsSelection.SetValue(Canvas.TopProperty, 485.0#)

        ' In shield modes 0 and 1 the division line panel is hidden rather than stacked below the
        ' tinctures.
        Select Case m_iShieldMode
            Case 0, 1
                DivLineGrid.Visibility = Windows.Visibility.Collapsed
            Case Else
                DivLineGrid.SetValue(Canvas.TopProperty, 460.0#)
        End Select

    End Sub


    Private Sub DivisionLineSelect_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Clicks are ignored while m_bScreenDisabled is True, as in the other panel handlers.
        If m_bScreenDisabled = False Then
            DivLineGrid.SetValue(Canvas.TopProperty, 20.0#)
            TinctureGrid.SetValue(Canvas.TopProperty, 460.0#)
            OptionsSelection.SetValue(Canvas.TopProperty, 485.0#)
        End If

    End Sub

    Private Sub ShowTinctures()
        Dim v_tinctureOption As tinctureSelection
        Dim v_charge As Charge
        Dim v_sliderStep As Integer
        Dim v_bShowForFur As Boolean

        v_bShowForFur = False
        ' The default is a single-tincture choice. Only the divisions of the field listed below
        ' switch to the two-tincture panel.
        v_tinctureOption = tinctureSelection.one
        If m_selectedScreenItem.areaType = utils.ScreenAreaTypes.DivisionOfField Then
            Select Case m_theShield.DivisionOfField
                Case Shield.FieldDivisions.Paly, Shield.FieldDivisions.Barry, Shield.FieldDivisions.Bendy
                    v_tinctureOption = tinctureSelection.two
                    sldDivCount.Minimum = 1
                    sldDivCount.Maximum = 3
                    DivCountArea.Visibility = Windows.Visibility.Visible
                    v_sliderStep = m_theShield.DivisionCount
                    ' Maps the division count onto the 1 to 3 slider: 6 gives 1, 8 gives 2 and 10
                    ' gives 3.
                    v_sliderStep = CType(((v_sliderStep - 6) / 2) + 1, Integer)
                    sldDivCount.Value = v_sliderStep
                ' Gyronny takes two tinctures but has no count slider, so the count area is
                ' hidden.
                Case Shield.FieldDivisions.Gyronny
                    v_tinctureOption = tinctureSelection.two
                    DivCountArea.Visibility = Windows.Visibility.Collapsed
            End Select
        ElseIf m_selectedScreenItem.areaType = utils.ScreenAreaTypes.Charge Then
            v_charge = m_theShield.GetCharge(m_selectedScreenItem.itemNum)
            ' Fountains and roundels set v_bShowForFur, which hides the fur choices below. Every
            ' other charge shows them.
            If v_charge.Type = Charge.ChargeType.SubOrdinary And (v_charge.SubOrdinaryType = Charge.SubOrdinaries.Fountain Or v_charge.SubOrdinaryType = Charge.SubOrdinaries.Roundel) Then
                v_bShowForFur = True
            End If
        End If

        ' With one tincture, the two-tincture panel and the chequy panel are hidden.
        If v_tinctureOption = tinctureSelection.one Then
            TinctureArea2.Visibility = Windows.Visibility.Collapsed
            Chequy.Visibility = Windows.Visibility.Collapsed

            TinctureArea.Visibility = Windows.Visibility.Visible
            If v_bShowForFur Then
                FurArea.Visibility = Windows.Visibility.Collapsed
            Else
                FurArea.Visibility = Windows.Visibility.Visible
            End If
        End If

        If v_tinctureOption = tinctureSelection.two Then
            TinctureArea.Visibility = Windows.Visibility.Collapsed
            FurArea.Visibility = Windows.Visibility.Collapsed
            Chequy.Visibility = Windows.Visibility.Collapsed
            TinctureArea2.Visibility = Windows.Visibility.Visible
        End If


        ' Whatever the selection, the tincture panel is opened at the top and the other two are
        ' pushed down.
        TinctureGrid.SetValue(Canvas.TopProperty, 20.0#)
        DivLineGrid.SetValue(Canvas.TopProperty, 460.0#)
        OptionsSelection.SetValue(Canvas.TopProperty, 485.0#)

    End Sub


    Private Sub TinctureSelect_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        If m_bScreenDisabled = False Then
            ShowTinctures()
        End If

    End Sub


    ''' <summary>
    ''' Builds one self-closing element named v_sNodeName with filltype, tinc1 and tinc2 as integer
    ''' attributes, e.g. &lt;colour filltype="n" tinc1="n" tinc2="n"  /&gt;. This is the form
    ''' SetItemColour reads back.
    ''' </summary>
    Private Function XDataColour(ByVal v_chargefill As ChargeFill, ByVal v_sNodeName As String)
        Dim v_sXMLString As String

        v_sXMLString = "<" & v_sNodeName
        v_sXMLString = v_sXMLString & " filltype=" & Chr(34) & Convert.ToInt32(v_chargefill.FillType) & Chr(34)
        v_sXMLString = v_sXMLString & " tinc1=" & Chr(34) & Convert.ToInt32(v_chargefill.TinctureValue1) & Chr(34)
        v_sXMLString = v_sXMLString & " tinc2=" & Chr(34) & Convert.ToInt32(v_chargefill.TinctureValue2) & Chr(34)
        v_sXMLString = v_sXMLString & "  />"

        Return v_sXMLString
    End Function


    Private Function GetShieldData() As String
        Dim v_sXMLString As String
        Dim v_idx As Integer

        ' Every value written is a number, so the string is built by plain concatenation with no
        ' escaping.
        v_sXMLString = "<SHIELD>"

        ' The version element records m_iShieldMode and is written before division and partition.
        ' UnpackShieldData relies on that order, because it raises the mode from this element
        ' before it reaches the others.
        v_sXMLString = v_sXMLString & "<version number=" & Chr(34) & m_iShieldMode & Chr(34) & " />"

        v_sXMLString = v_sXMLString & "<field_colours>"
        ' Field areas 1 to 3 of the shield are written as colour1 to colour3.
        v_sXMLString = v_sXMLString & XDataColour(m_theShield(1).Fill, "colour1")
        v_sXMLString = v_sXMLString & XDataColour(m_theShield(2).Fill, "colour2")
        v_sXMLString = v_sXMLString & XDataColour(m_theShield(3).Fill, "colour3")
        v_sXMLString = v_sXMLString & "</field_colours>"

        v_sXMLString = v_sXMLString & "<division type=" & Chr(34) & Convert.ToInt32(m_theShield.DivisionOfField) & Chr(34) & " />"
        v_sXMLString = v_sXMLString & "<partition type=" & Chr(34) & Convert.ToInt32(m_theShield.FieldLineType) & Chr(34) & " />"

        ' Deleted charges are skipped, so CHARGES can be written empty when every charge is
        ' flagged Deleted.
        If m_theShield.ChargeCount > 0 Then
            v_sXMLString = v_sXMLString & "<CHARGES>"

            For v_idx = 0 To m_theShield.ChargeCount - 1
                If m_theShield.GetCharge(v_idx).Deleted = False Then

                    ' Type and subtype are appended directly rather than through Convert.ToInt32.
                    ' UnpackShieldData reads them back as Integers.
                    v_sXMLString = v_sXMLString & "<charge type=" & Chr(34) & m_theShield.GetCharge(v_idx).Type & Chr(34)

                    Select Case m_theShield.GetCharge(v_idx).Type
                        Case Charge.ChargeType.HonourableOrdinary
                            v_sXMLString = v_sXMLString & " subtype=" & Chr(34) & m_theShield.GetCharge(v_idx).HonourableOrdinaryType & Chr(34)
                        Case Charge.ChargeType.SubOrdinary
                            v_sXMLString = v_sXMLString & " subtype=" & Chr(34) & m_theShield.GetCharge(v_idx).SubOrdinaryType & Chr(34)
                            ' Only subordinaries store a shieldpos, and honourable ordinaries
                            ' store only their subtype.
                            v_sXMLString = v_sXMLString & " shieldpos=" & Chr(34) & m_theShield.GetCharge(v_idx).Position & Chr(34)
                    End Select
                    v_sXMLString = v_sXMLString & " >"
                    ' Only Fill1 of each charge is saved.
                    v_sXMLString = v_sXMLString & XDataColour(m_theShield.GetCharge(v_idx).Fill1, "colour")
                    v_sXMLString = v_sXMLString & "</charge>"
                End If
            Next

            v_sXMLString = v_sXMLString & "</CHARGES>"
        End If

        v_sXMLString = v_sXMLString & "</SHIELD>"

        Return v_sXMLString
    End Function


    Private Sub SetItemColour(ByRef r_chargeFill As ChargeFill, ByVal v_elem As XElement)
        Dim v_tinc As Integer
        Dim v_tinc2 As Integer
        Dim v_sValue As String

        ' FillType defaults to Tincture, so data without a filltype attribute loads as a plain
        ' tincture.
        r_chargeFill.FillType = ChargeFill.FillTypes.Tincture

        ' CStr of a missing attribute gives Nothing, which is how an absent filltype is detected.
        v_sValue = CStr(v_elem.Attribute("filltype"))
        If IsNothing(v_sValue) = False Then
            r_chargeFill.FillType = CType(CType(v_elem.Attribute("filltype"), Integer), ChargeFill.FillTypes)
        End If

        ' tinc1 and tinc2 are required, because converting a missing attribute to Integer throws.
        ' UnpackShieldData catches that and returns -1.
        v_tinc = CType(v_elem.Attribute("tinc1"), Integer)
        v_tinc2 = CType(v_elem.Attribute("tinc2"), Integer)
        r_chargeFill.TinctureValue1 = CType(v_tinc, ChargeFill.BaseTinctures)
        r_chargeFill.TinctureValue2 = CType(v_tinc2, ChargeFill.BaseTinctures)

    End Sub


    ''' <summary>
    ''' Returns the version number found, 0 when there is no version element, or -1 if parsing or
    ''' any lookup fails.
    ''' </summary>
    Private Function UnpackShieldData(ByVal v_sData As String) As Integer
        Dim v_version As Integer = 0
        Dim v_xelem As XElement

        Try
            Dim v_xdoc As XDocument
            Dim v_shieldItem As XElement
            Dim v_idx As Integer
            Dim v_divisiontype As Integer
            Dim v_partitiontype As Integer
            Dim v_newCharge As Charge
            Dim v_chargetype As Charge.ChargeType
            Dim pos As Integer
            Dim v_charge As XElement
            Dim v_honourableOrdinaryType As Charge.HonourableOrdinaries
            Dim v_subOrdinaryType As Charge.SubOrdinaries

            v_xdoc = XDocument.Parse(v_sData)
            ' The three field colours are read first, outside the loop. A missing SHIELD,
            ' field_colours or colourN element throws, and the whole load returns -1.
            v_xelem = v_xdoc.Element("SHIELD").Element("field_colours").Element("colour1")
            SetItemColour(m_theShield(1).Fill, v_xelem)
            v_xelem = v_xdoc.Element("SHIELD").Element("field_colours").Element("colour2")
            SetItemColour(m_theShield(2).Fill, v_xelem)
            v_xelem = v_xdoc.Element("SHIELD").Element("field_colours").Element("colour3")
            SetItemColour(m_theShield(3).Fill, v_xelem)


            ' The division is reset before the loop, so data without a division element ends up
            ' undivided.
            m_theShield.DivisionOfField = Shield.FieldDivisions.None
            ' Children are handled in document order, so the version element must come before
            ' division for m_iShieldMode to be raised in time.
            For Each v_shieldItem In v_xdoc.Element("SHIELD").Elements
                If v_shieldItem.Name = "version" Then
                    v_version = CType(v_shieldItem.Attribute("number"), Integer)
                    If v_version <> -1 Then
                        ' The stored version only ever raises m_iShieldMode here, never lowers it.
                        If m_iShieldMode < v_version Then
                            m_iShieldMode = v_version
                        End If
                    End If
                End If

                ' in 1.1 version we add division and partition details
                If v_shieldItem.Name = "division" Then
                    ' Division and partition are ignored unless the mode is above 1.
                    If m_iShieldMode > 1 Then
                        ' This reads the first division element of SHIELD, not necessarily the one
                        ' the loop is on.
                        v_divisiontype = CType(v_xdoc.Element("SHIELD").Element("division").Attribute("type"), Integer)
                        ' In DivOfField mode, any division type above 8 falls back to 0.
                        If m_iShieldMode = utils.ShieldDesignMode.DivOfField And v_divisiontype > 8 Then
                            ' code for version 1.2 - if the division is a post 1.1 one then just use no division
                            v_divisiontype = 0
                        End If
                        m_theShield.DivisionOfField = CType(v_divisiontype, Shield.FieldDivisions)
                    End If
                End If
                If v_shieldItem.Name = "partition" Then
                    If m_iShieldMode > 1 Then
                        v_partitiontype = CType(v_xdoc.Element("SHIELD").Element("partition").Attribute("type"), Integer)
                        m_theShield.FieldLineType = CType(v_partitiontype, Shield.LineTypes)
                    End If
                End If

                ' Charges are added through the shield's Add methods, so they join whatever
                ' charges m_theShield already holds.
                If v_shieldItem.Name = "CHARGES" Then
                    For Each v_charge In v_shieldItem.Elements
                        If v_charge.Name = "charge" Then
                            v_chargetype = CType(CType(v_charge.Attribute("type"), Integer), Charge.ChargeType)
                            Select Case v_chargetype
                                Case Charge.ChargeType.HonourableOrdinary
                                    v_honourableOrdinaryType = CType(CType(v_charge.Attribute("subtype"), Integer), Charge.HonourableOrdinaries)
                                    v_idx = m_theShield.AddHonourableOrdinary(v_honourableOrdinaryType, -1)
                                    v_xelem = v_charge.Element("colour")
                                    v_newCharge = m_theShield.GetCharge(v_idx)
                                    SetItemColour(v_newCharge.Fill1, v_xelem)
                                Case Charge.ChargeType.SubOrdinary
                                    v_subOrdinaryType = CType(CType(v_charge.Attribute("subtype"), Integer), Charge.SubOrdinaries)
                                    ' A missing shieldpos means position 0. A position that
                                    ' LocateChargePosItem cannot find makes the charge be skipped
                                    ' with no error.
                                    pos = 0
                                    If Not v_charge.Attribute("shieldpos") Is Nothing Then
                                        pos = CType(v_charge.Attribute("shieldpos"), Integer)
                                    End If
                                    If LocateChargePosItem(pos) <> -1 Then
                                        v_idx = m_theShield.AddSubOrdinary(v_subOrdinaryType, pos, -1, ChargeFill.BaseTinctures.Argent)
                                        v_xelem = v_charge.Element("colour")
                                        v_newCharge = m_theShield.GetCharge(v_idx)
                                        SetItemColour(v_newCharge.Fill1, v_xelem)
                                    End If
                            End Select
                        End If
                    Next
                End If

            Next v_shieldItem


        Catch ex As Exception
            ' Any failure gives -1. Colours, divisions and charges set before the failure stay
            ' applied to m_theShield.
            v_version = -1
        End Try

        Return v_version

    End Function


    Private Sub SaveCurrentShield()
        Using myStore As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForApplication()
            ' CreateFile replaces any earlier file of the same name, so only the latest shield is
            ' stored.
            Using myUserStream As IsolatedStorageFileStream = myStore.CreateFile(STORAGE_FILENAME)
                Dim myWriter As New StreamWriter(myUserStream)
                myWriter.Write(GetShieldData())
                myWriter.Close()
            End Using
        End Using

        ' After a save completes, both load warnings are hidden.
        loadwarning0.Visibility = Windows.Visibility.Collapsed
        loadwarning1.Visibility = Windows.Visibility.Collapsed

    End Sub


    Private Sub LoadShield()
        Dim v_sShieldData As String
        Dim v_version As Integer

        Try
            Using myStore As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForApplication()
                ' A missing file leaves the shield as it is with no warning, and an empty file is
                ' ignored the same way.
                If myStore.FileExists(STORAGE_FILENAME) Then
                    Using myUserStream As IsolatedStorageFileStream = myStore.OpenFile(STORAGE_FILENAME, FileMode.Open)
                        Dim myReader As New StreamReader(myUserStream)
                        v_sShieldData = myReader.ReadToEnd()
                        myReader.Close()
                        If v_sShieldData <> "" Then
                            v_version = UnpackShieldData(v_sShieldData)
                            If v_version = -1 Then
                                ' oh dear - shield data corrupt!
                                loadwarning0.Visibility = Windows.Visibility.Visible
                            End If
                        End If
                    End Using
                End If
            End Using

        Catch ex As Exception
            ' no data for shield.
            loadwarning0.Visibility = Windows.Visibility.Visible
        End Try


    End Sub


    Private Sub SaveChanges_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        SaveCurrentShield()
        ' After saving, the Save button is disabled and the host page's ResetShieldChanges script
        ' function is invoked. ChangeMade does the reverse with SetShieldChanges.
        SaveChanges.IsEnabled = False
        Dim v_scriptObject As ScriptObject = CType(HtmlPage.Window.GetProperty("ResetShieldChanges"), ScriptObject)
        v_scriptObject.InvokeSelf()
    End Sub


    Private Sub ChangeMade()
        SaveChanges.IsEnabled = True
        ' Every editing handler here calls ChangeMade. It expects the host page window to define a
        ' script function named SetShieldChanges.
        Dim v_scriptObject As ScriptObject = CType(HtmlPage.Window.GetProperty("SetShieldChanges"), ScriptObject)
        v_scriptObject.InvokeSelf()
    End Sub


    Private Sub ClosePopup1_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Closing the popup without a choice re-enables the options, as the choosing handlers do
        ' after adding a charge.
        Popup1.Visibility = Windows.Visibility.Collapsed
        EnableAllOptions()
    End Sub


    Private Sub OptionsSelect_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        If m_bScreenDisabled = False Then
            OptionsSelection.SetValue(Canvas.TopProperty, 20.0#)
            ' In mode 1 only the tincture panel sits below the options. In other modes the
            ' division line panel is stacked below it as well.
            If m_iShieldMode = 1 Then
                TinctureGrid.SetValue(Canvas.TopProperty, 485.0#)
            Else
                TinctureGrid.SetValue(Canvas.TopProperty, 460.0#)
                DivLineGrid.SetValue(Canvas.TopProperty, 485.0#)
            End If
        End If

    End Sub

End Class
