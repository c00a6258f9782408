' Builds the plain-text blazon of the current shield and several of the design controls used to
' edit it, all as part of the Page user control. The offset functions turn a partition line type
' into a signed shift taken from the angled and embattled indent fields. The two division
' functions create positioned, filled rectangles that, when area selection is on, carry a tag
' describing the area and send left clicks to SelectScreenItem. GetBlazoning runs CheckBlazon
' first, then writes the field and its division, then makes four passes over the shield's charge
' list. DrawDivisionLinesSelection rebuilds the line-type picker through AddDivisionSection, whose
' sample panels send clicks to SetDivisionLine.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Shapes

Partial Public Class Page
    Inherits UserControl

#Region "division lines"
    ''' <summary>
    ''' Gives the shift for the end of a vertical partition line. Angled and bevilled add half the
    ''' angled indent. Embattled, dovetailed, indented, invected and engrailed subtract half the
    ''' embattled indent. None, ragully and anything else give zero. For example, with
    ''' m_dblEmbattledIndent at 10, Embattled returns -5.
    ''' </summary>
    Private Function EndOfVerticalLineOffsets(v_linetype As Shield.LineTypes) As Double
        ' Nothing on a Double is 0.0, and every branch below overwrites it anyway.
        EndOfVerticalLineOffsets = Nothing
        Select Case v_linetype
            Case Shield.LineTypes.None
                EndOfVerticalLineOffsets = 0.0
            Case Shield.LineTypes.Angled, Shield.LineTypes.Bevilled
                EndOfVerticalLineOffsets = m_dblAngledIndent / 2.0
            Case Shield.LineTypes.Embattled
                EndOfVerticalLineOffsets = -m_dblEmbattledIndent / 2.0
            Case Shield.LineTypes.Dovetailed
                EndOfVerticalLineOffsets = -m_dblEmbattledIndent / 2.0
            Case Shield.LineTypes.Indented
                EndOfVerticalLineOffsets = -m_dblEmbattledIndent / 2.0
            Case Shield.LineTypes.Invected, Shield.LineTypes.Engrailed
                EndOfVerticalLineOffsets = -m_dblEmbattledIndent / 2.0
            Case Shield.LineTypes.Ragully
                EndOfVerticalLineOffsets = 0.0
            Case Else
                EndOfVerticalLineOffsets = 0.0
        End Select
    End Function
    ''' <summary>
    ''' Shift for the start of a horizontal partition line. Unlike the vertical end shift, indented,
    ''' invected and engrailed are positive here. Ragully falls to Case Else and gives zero.
    ''' </summary>
    Private Function StartOfHorizontalLineOffsets(v_linetype As Shield.LineTypes) As Double
        Select Case v_linetype
            Case Shield.LineTypes.None
                StartOfHorizontalLineOffsets = 0.0
            Case Shield.LineTypes.Angled, Shield.LineTypes.Bevilled
                StartOfHorizontalLineOffsets = m_dblAngledIndent / 2.0
            Case Shield.LineTypes.Embattled
                StartOfHorizontalLineOffsets = -m_dblEmbattledIndent / 2.0
            Case Shield.LineTypes.Dovetailed
                StartOfHorizontalLineOffsets = -m_dblEmbattledIndent / 2.0
            Case Shield.LineTypes.Indented
                StartOfHorizontalLineOffsets = m_dblEmbattledIndent / 2.0
            Case Shield.LineTypes.Invected, Shield.LineTypes.Engrailed
                StartOfHorizontalLineOffsets = m_dblEmbattledIndent / 2.0
            Case Else
                StartOfHorizontalLineOffsets = 0.0
        End Select
    End Function
    ''' <summary>
    ''' Shift for the end of a horizontal line. It mirrors the start shift only for angled and
    ''' bevilled. With m_dblAngledIndent at 8, the start gets +4 and the end gets -4. Indented,
    ''' invected and engrailed stay positive at both ends.
    ''' </summary>
    Private Function EndOfHorizontalLineOffsets(v_linetype As Shield.LineTypes) As Double
        Select Case v_linetype
            Case Shield.LineTypes.None
                EndOfHorizontalLineOffsets = 0.0
            Case Shield.LineTypes.Angled, Shield.LineTypes.Bevilled
                EndOfHorizontalLineOffsets = -m_dblAngledIndent / 2.0
            Case Shield.LineTypes.Embattled
                EndOfHorizontalLineOffsets = -m_dblEmbattledIndent / 2.0
            Case Shield.LineTypes.Dovetailed
                EndOfHorizontalLineOffsets = -m_dblEmbattledIndent / 2.0
            Case Shield.LineTypes.Indented
                EndOfHorizontalLineOffsets = m_dblEmbattledIndent / 2.0
            Case Shield.LineTypes.Invected, Shield.LineTypes.Engrailed
                EndOfHorizontalLineOffsets = m_dblEmbattledIndent / 2.0
            Case Else
                EndOfHorizontalLineOffsets = 0.0
        End Select
    End Function
#Region "shield and area creation"

    ''' <summary>
    ''' Creates an unclipped rectangle for one area of the shield. The fill comes from the
    ''' ChargeFill, with the optional transform applied. The tag records the area type, the item
    ''' number and the fill number (default 1), so the click handler can tell which area was hit.
    ''' </summary>
    Private Function DivisionRectangle(v_t As Double, v_l As Double, v_w As Double, v_h As Double, v_fill As ChargeFill, v_scrnArea As utils.ScreenAreaTypes, v_scrnAreaItem As Integer, Optional v_fillnum As Integer = 1, Optional v_fillTrans As ChargeFill.FillTransform = ChargeFill.FillTransform.None) As Rectangle
        Dim ret As Rectangle
        Dim scrnItem As screenItem
        scrnItem.areaType = v_scrnArea
        scrnItem.itemNum = v_scrnAreaItem
        scrnItem.fillNum = v_fillnum

        ret = New Rectangle
        ' Canvas.WidthProperty and HeightProperty are the inherited FrameworkElement properties,
        ' so these lines set the rectangle's own size, while Top and Left place it on the parent
        ' canvas.
        ret.SetValue(Canvas.TopProperty, v_t)
        ret.SetValue(Canvas.LeftProperty, v_l)
        ret.SetValue(Canvas.WidthProperty, v_w)
        ret.SetValue(Canvas.HeightProperty, v_h)

        ret.StrokeThickness = 1
        ret.Fill = v_fill.GetFill(v_fillTrans)

        ' Tag, hand cursor and handler are set only when selection is enabled, so in display-only
        ' mode the rectangles do not react to clicks.
        If m_bEnableAreaSelection Then
            ret.Tag = scrnItem
            ret.Cursor = Cursors.Hand
            AddHandler ret.MouseLeftButtonUp, New MouseButtonEventHandler(AddressOf Me.SelectScreenItem)
        End If

        Return ret
    End Function
    ''' <summary>
    ''' Same as DivisionRectangle, but the rectangle is clipped by a geometry, so only the part
    ''' inside that path is drawn. This is used for areas that are not rectangular.
    ''' </summary>
    Private Function DivisionClippedArea(v_t As Double, v_l As Double, v_w As Double, v_h As Double, v_fill As ChargeFill, v_cliGeo As PathGeometry, v_scrnArea As utils.ScreenAreaTypes, v_scrnAreaItem As Integer, Optional v_fillnum As Integer = 1, Optional v_fillTrans As ChargeFill.FillTransform = ChargeFill.FillTransform.None) As Rectangle
        Dim ret As Rectangle
        Dim scrnItem As screenItem
        scrnItem.areaType = v_scrnArea
        scrnItem.itemNum = v_scrnAreaItem
        scrnItem.fillNum = v_fillnum

        ret = New Rectangle
        ret.SetValue(Canvas.TopProperty, v_t)
        ret.SetValue(Canvas.LeftProperty, v_l)
        ret.SetValue(Canvas.WidthProperty, v_w)
        ret.SetValue(Canvas.HeightProperty, v_h)

        ret.StrokeThickness = 1
        ret.Fill = v_fill.GetFill(v_fillTrans)
        ' Clip is read in the rectangle's own coordinates, so the geometry must be measured from
        ' the rectangle's top-left corner, not from the canvas.
        ret.Clip = v_cliGeo

        If m_bEnableAreaSelection Then
            ret.Cursor = Cursors.Hand
            ret.Tag = scrnItem
            AddHandler ret.MouseLeftButtonUp, New MouseButtonEventHandler(AddressOf Me.SelectScreenItem)
        End If

        Return ret
    End Function
    ''' <summary>
    ''' Returns the bounding box for the live shield or for the thumbnails. For Thumbs the width is
    ''' 35, so h = 35/3 + 35*0.866 ≈ 11.67 + 30.31 ≈ 41.98.
    ''' </summary>
    Private Function GetRect(rectType As utils.RectTypes) As myRect
        Select Case rectType
            Case utils.RectTypes.Field
                With GetRect
                    .t = m_dblShieldTop
                    .l = m_dblShieldLeft
                    .w = m_dblShieldWidth
                    .h = m_dblShieldHeight
                End With
            Case utils.RectTypes.Thumbs
                With GetRect
                    .t = 0
                    .l = 0
                    .w = 35
                    .h = (.w / 3) + .w * 0.866
                End With
        End Select
        ' mid_h is set after the Select, so both cases get it at 48% of the height. For the
        ' thumbnail that is about 20.15.
        With GetRect
            .mid_h = .h * 0.48
        End With
    End Function
    ''' <summary>
    ''' Same shape formula for any width. Width 60 gives h = 20 + 51.96 = 71.96 and mid_h ≈ 34.54.
    ''' </summary>
    Private Function GetRect(v_dblWidth As Double) As myRect
        With GetRect
            .t = 0
            .l = 0
            .w = v_dblWidth
            .h = (.w / 3) + .w * 0.866
            .mid_h = .h * 0.48
        End With
    End Function
#End Region
#Region "Blazon"
    ''' <summary>
    ''' Two fills count as equal only when the fill type and both tinctures all match. No other
    ''' property of the fill is compared.
    ''' </summary>
    Private Function ChargeFillCompare(v_cfill1 As ChargeFill, v_cfill2 As ChargeFill) As Boolean
        ChargeFillCompare = False
        If v_cfill1.FillType = v_cfill2.FillType Then
            If v_cfill1.TinctureValue1 = v_cfill2.TinctureValue1 And v_cfill1.TinctureValue2 = v_cfill2.TinctureValue2 Then
                ChargeFillCompare = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Fails only for a divided field whose first two areas have equal fills, and then writes the
    ''' reason into the ByRef message. An undivided field always passes.
    ''' </summary>
    Private Function CheckBlazon(ByRef r_sMessage As String) As Boolean
        CheckBlazon = True
        ' VB's And evaluates both operands, so the fills of areas 1 and 2 are read even when the
        ' field is undivided.
        If Not (m_theShield.DivisionOfField = Shield.FieldDivisions.None) And ChargeFillCompare(m_theShield(1).Fill, m_theShield(2).Fill) Then
            CheckBlazon = False
            r_sMessage = "The same colour has been used twice. Please correct"
        End If
    End Function
    ''' <summary>
    ''' Builds the blazon in a fixed order: the field, the semy charges, the honourable ordinary,
    ''' the charges around it, and then the charges on it. Each pass skips deleted charges and any
    ''' charge whose position has no group.
    ''' </summary>
    Private Function GetBlazoning() As String
        Dim ourChargeIndex As Integer
        Dim oHonourableOrdinaryType As Charge.HonourableOrdinaries
        Dim bFirstCharge As Boolean
        GetBlazoning = ""

        ' The function's own return value is passed as the ByRef message. On failure the error
        ' text becomes the result. On success it is replaced by "A shield ".
        If CheckBlazon(GetBlazoning) Then
            GetBlazoning = "A shield "
            If m_theShield.DivisionOfField = Shield.FieldDivisions.None Then
                GetBlazoning = GetBlazoning & m_theShield(1).Fill.Blazon
            Else
                ' The division name is followed by a space. Only the listed divisions then get
                ' "first and second" fills. Any other division ends with just its name.
                GetBlazoning = GetBlazoning & getDivisionName(m_theShield.DivisionOfField, m_theShield.DivisionCount) & " "
                Select Case m_theShield.DivisionOfField
                    Case Shield.FieldDivisions.Quarterly, Shield.FieldDivisions.PerBend, Shield.FieldDivisions.PerBendSinister, Shield.FieldDivisions.PerSaltire, _
                         Shield.FieldDivisions.PerCheveron, Shield.FieldDivisions.PerPall, Shield.FieldDivisions.Barry, Shield.FieldDivisions.Gyronny, _
                         Shield.FieldDivisions.Paly, Shield.FieldDivisions.Bendy
                        GetBlazoning = GetBlazoning & m_theShield(1).Fill.Blazon & " and " & m_theShield(2).Fill.Blazon
                    Case Shield.FieldDivisions.PerPale, Shield.FieldDivisions.PerFess
                        ' Only per pale and per fess can name a partition line. With an embattled
                        ' line and fills blazoned "gules" and "or", the text reads "A shield per
                        ' pale embattled gules and or".
                        If Not (m_theShield.FieldLineType = Shield.LineTypes.None) Then GetBlazoning = GetBlazoning & getLineName(m_theShield.FieldLineType) & " "
                        GetBlazoning = GetBlazoning & m_theShield(1).Fill.Blazon & " and " & m_theShield(2).Fill.Blazon
                End Select
            End If

            ' Charges are described only in modes past Party, and only when the shield holds at
            ' least one charge.
            If m_iShieldMode > utils.ShieldDesignMode.Party And m_theShield.ChargeCount > 0 Then
                Dim bInsertedByCharge As Boolean
                Dim theCharge As Charge
                Dim theChargeOnHonOrd As Charge
                Dim chargePosItem As Integer

                bInsertedByCharge = False

                'Find the semy charges
                For ourChargeIndex = 0 To m_theShield.ChargeCount - 1
                    ' First pass: subordinaries whose position group is semy add ", semy of" and
                    ' then the plural-form name and the fill. LocateChargePosItem returns -1 for a
                    ' position with no group, and such charges are skipped.
                    theCharge = m_theShield.GetCharge(ourChargeIndex)
                    If Not (theCharge.Deleted) Then
                        If theCharge.Type = Charge.ChargeType.SubOrdinary Then
                            chargePosItem = LocateChargePosItem(theCharge.Position)
                            If chargePosItem <> -1 Then
                                If m_oaChargePosGroups(chargePosItem).IsSemy Then
                                    GetBlazoning = GetBlazoning & ", semy of " & theCharge.GetChargeName(True) & " " & theCharge.Fill1.Blazon
                                End If
                            End If
                        End If
                    End If
                Next ourChargeIndex

                'charge on a honourable ordinary
                For ourChargeIndex = 0 To m_theShield.ChargeCount - 1
                    ' Second pass: each honourable ordinary other than a chief is written out.
                    ' Charged decides whether it gets an " on " prefix, because other charges lie
                    ' on it. If there are several, oHonourableOrdinaryType keeps the last one. If
                    ' there are none, it keeps the enum's default zero value.
                    theChargeOnHonOrd = m_theShield.GetCharge(ourChargeIndex)
                    If Not (theChargeOnHonOrd.Deleted) Then
                        If theChargeOnHonOrd.Type = Charge.ChargeType.HonourableOrdinary And theChargeOnHonOrd.HonourableOrdinaryType <> Charge.HonourableOrdinaries.Chief Then
                            oHonourableOrdinaryType = theChargeOnHonOrd.HonourableOrdinaryType
                            bInsertedByCharge = Charged(m_theShield, theChargeOnHonOrd.HonourableOrdinaryType)
                            If bInsertedByCharge Then
                                GetBlazoning = GetBlazoning & " on " & theChargeOnHonOrd.GetChargeName(False) & " " & theChargeOnHonOrd.Fill1.Blazon
                            Else
                                GetBlazoning = GetBlazoning & " " & theChargeOnHonOrd.GetChargeName(False) & " " & theChargeOnHonOrd.Fill1.Blazon
                            End If
                        End If
                    End If
                Next ourChargeIndex

                'charges between charge on honourable ordinary
                bFirstCharge = True
                ' Third pass: groups that are not semy, belong to the recorded ordinary and are
                ' not on their parent are joined into one list. The first gets " between " unless
                ' its group names no ordinary. Later ones get " and ".
                For ourChargeIndex = 0 To m_theShield.ChargeCount - 1
                    theCharge = m_theShield.GetCharge(ourChargeIndex)
                    If Not (theCharge.Deleted) Then
                        If theCharge.Type = Charge.ChargeType.SubOrdinary Then
                            chargePosItem = LocateChargePosItem(theCharge.Position)
                            If chargePosItem <> -1 Then
                                If Not (m_oaChargePosGroups(chargePosItem).IsSemy) And m_oaChargePosGroups(chargePosItem).OnHonourableOrd = oHonourableOrdinaryType And Not (m_oaChargePosGroups(chargePosItem).IsOnParent) Then
                                    If bFirstCharge Then
                                        If Not (m_oaChargePosGroups(chargePosItem).OnHonourableOrd = Charge.HonourableOrdinaries.None) Then GetBlazoning = GetBlazoning & " between "
                                        bFirstCharge = False
                                    Else
                                        GetBlazoning = GetBlazoning & " and "
                                    End If
                                    GetBlazoning = GetBlazoning & " " & GetChargeBlazon(theCharge)
                                End If
                            End If
                        End If
                    End If
                Next ourChargeIndex

                'charges on the honourable ordinary
                For ourChargeIndex = 0 To m_theShield.ChargeCount - 1
                    ' Fourth pass: groups marked as lying on the recorded ordinary are appended
                    ' last, after the "between" list.
                    theChargeOnHonOrd = m_theShield.GetCharge(ourChargeIndex)
                    If Not (theChargeOnHonOrd.Deleted) Then
                        If theChargeOnHonOrd.Type = Charge.ChargeType.SubOrdinary Then
                            chargePosItem = LocateChargePosItem(theChargeOnHonOrd.Position)
                            If chargePosItem <> -1 Then
                                If m_oaChargePosGroups(chargePosItem).OnHonourableOrd = oHonourableOrdinaryType And m_oaChargePosGroups(chargePosItem).IsOnParent Then
                                    GetBlazoning = GetBlazoning & " " & GetChargeBlazon(theChargeOnHonOrd)
                                End If
                            End If
                        End If
                    End If
                Next ourChargeIndex
            End If
            ' Capitalises the first letter. The text is never empty here, because it starts with
            ' "A shield ".
            GetBlazoning = GetBlazoning.Substring(0, 1).ToUpper & GetBlazoning.Substring(1)
        End If
    End Function
    ''' <summary>
    ''' Expands the charge's group blazon template. The first "%c" becomes the singular name. If
    ''' there is no "%c", the first "%p" becomes the plural name. An empty template is treated as
    ''' "%c". For example, "three %p" with plural "mullets" gives "three mullets".
    ''' </summary>
    Private Function GetChargeBlazon(v_oCharge As Charge) As String
        Dim chargePosItem As Integer
        Dim foundPos As Integer
        GetChargeBlazon = ""
        chargePosItem = LocateChargePosItem(v_oCharge.Position)

        If chargePosItem <> -1 Then
            GetChargeBlazon = m_oaChargePosGroups(chargePosItem).Blazon
            ' Without this default, a group with no template would produce an empty description
            ' instead of the charge's name.
            If GetChargeBlazon = "" Then GetChargeBlazon = "%c"

            foundPos = GetChargeBlazon.IndexOf("%c")
            If foundPos >= 0 Then
                If foundPos = 0 Then
                    GetChargeBlazon = v_oCharge.GetChargeName(False) & GetChargeBlazon.Substring(2)
                Else
                    ' Substring(foundPos + 2) skips the two marker characters, so only the first
                    ' marker is replaced and any later ones stay as written.
                    GetChargeBlazon = GetChargeBlazon.Substring(0, foundPos) & v_oCharge.GetChargeName(False) & GetChargeBlazon.Substring(foundPos + 2)
                End If
            Else
                foundPos = GetChargeBlazon.IndexOf("%p")
                If foundPos >= 0 Then
                    If foundPos = 0 Then
                        GetChargeBlazon = v_oCharge.GetChargeNamePlural & GetChargeBlazon.Substring(2)
                    Else
                        GetChargeBlazon = GetChargeBlazon.Substring(0, foundPos) & v_oCharge.GetChargeNamePlural & GetChargeBlazon.Substring(foundPos + 2)
                    End If
                End If
            End If

            ' The fill is appended to every charge except roundel and fountain subordinaries,
            ' whose names are not followed by a tincture here.
            If Not (v_oCharge.Type = Charge.ChargeType.SubOrdinary) Or (v_oCharge.Type = Charge.ChargeType.SubOrdinary And Not (v_oCharge.SubOrdinaryType = Charge.SubOrdinaries.Roundel) And Not (v_oCharge.SubOrdinaryType = Charge.SubOrdinaries.Fountain)) Then
                GetChargeBlazon = GetChargeBlazon & " " & v_oCharge.Fill1.Blazon
            End If
        Else
            ' This text goes straight into the blazon when the charge's position has no group.
            GetChargeBlazon = "Error location charge position"
        End If
    End Function
    ''' <summary>
    ''' Lower-case line names for the blazon. None gives an empty string, though GetBlazoning skips
    ''' None before calling. Unknown values give "???".
    ''' </summary>
    Private Function getLineName(v_LineType As Shield.LineTypes) As String
        Select Case v_LineType
            Case Shield.LineTypes.None
                Return ""
            Case Shield.LineTypes.Angled
                Return "angled"
            Case Shield.LineTypes.Bevilled
                Return "bevilled"
            Case Shield.LineTypes.Embattled
                Return "embattled"
            Case Shield.LineTypes.Dovetailed
                Return "dovetailed"
            Case Shield.LineTypes.Indented
                Return "indented"
            Case Shield.LineTypes.Invected
                Return "invected"
            Case Shield.LineTypes.Engrailed
                Return "engrailed"
            Case Shield.LineTypes.Ragully
                Return "ragully"
            Case Else
                Return "???"
        End Select
    End Function
    ''' <summary>
    ''' Only 6, 8, 10 and 12 are spelled out. Any other count is shown in braces, so 7 becomes
    ''' "{7}".
    ''' </summary>
    Private Function numericToText(v_iValue As Integer) As String
        Dim sTemp As String
        sTemp = ""

        Select Case v_iValue
            Case 6
                sTemp = "six"
            Case 8
                sTemp = "eight"
            Case 10
                sTemp = "ten"
            Case 12
                sTemp = "twelve"
            Case Else
                sTemp = "{" & v_iValue.ToString & "}"
        End Select
        numericToText = sTemp
    End Function
    ''' <summary>
    ''' Names the field division for the blazon. The counted divisions take their number from
    ''' v_iDivisionCount, and zero means the usual default: six for barry, paly and bendy, and eight
    ''' for gyronny.
    ''' </summary>
    Private Function getDivisionName(v_fieldDiv As Shield.FieldDivisions, v_iDivisionCount As Integer) As String
        Select Case v_fieldDiv
            Case Shield.FieldDivisions.None
                Return "none"
            Case Shield.FieldDivisions.PerBend
                Return "per bend"
            Case Shield.FieldDivisions.PerBendSinister
                Return "per bend sinister"
            Case Shield.FieldDivisions.PerCheveron
                Return "per cheveron"
            Case Shield.FieldDivisions.PerFess
                Return "per fess"
            Case Shield.FieldDivisions.PerPale
                Return "per pale"
            Case Shield.FieldDivisions.PerPall
                Return "per pall"
            Case Shield.FieldDivisions.PerSaltire
                Return "per saltire"
            Case Shield.FieldDivisions.Quarterly
                Return "quarterly"
            Case Shield.FieldDivisions.Barry
                ' These branches assign to the function name instead of using Return. The value is
                ' returned when control leaves End Select.
                getDivisionName = "Barry of "
                If v_iDivisionCount = 0 Then
                    getDivisionName = getDivisionName & "six"
                Else
                    getDivisionName = getDivisionName & numericToText(v_iDivisionCount)
                End If
            Case Shield.FieldDivisions.Gyronny
                getDivisionName = "Gyronny of "
                If v_iDivisionCount = 0 Then
                    getDivisionName = getDivisionName & "eight"
                Else
                    getDivisionName = getDivisionName & numericToText(v_iDivisionCount)
                End If
            Case Shield.FieldDivisions.Paly
                getDivisionName = "Paly of "
                If v_iDivisionCount = 0 Then
                    getDivisionName = getDivisionName & "six"
                Else
                    getDivisionName = getDivisionName & numericToText(v_iDivisionCount)
                End If
            Case Shield.FieldDivisions.Bendy
                getDivisionName = "Bendy of "
                If v_iDivisionCount = 0 Then
                    getDivisionName = getDivisionName & "six"
                Else
                    getDivisionName = getDivisionName & numericToText(v_iDivisionCount)
                End If
            Case Else
                Return "{unknown}"
        End Select
    End Function
    ''' <summary>
    ''' Adds one clickable sample to the partition-line picker. It is a 150 by 20 white canvas at
    ''' the given top and left, holding a black sample of the line and a label. The panel's Tag
    ''' holds the line type for SetDivisionLine. Each patterned sample uses the x range 10 to 140.
    ''' </summary>
    Private Sub AddDivisionSection(v_t As Double, v_l As Double, v_LineType As Shield.LineTypes)

        Dim ourPanel As Canvas
        Dim ourLine As Path
        Dim ourLabel As String
        Dim ourText As TextBlock
        Dim path1 As clipPath

        Dim width As Double
        Dim heigh As Double

        width = 150
        heigh = 20

        Dim px As Double
        Dim middle As Double
        Dim i As Integer
        Dim size As Double
        Dim upto As Integer
        Dim sweep As SweepDirection
        Dim first As Double
        Dim offset As Double
        Dim points As Integer
        Dim points_plus As Double


        ourLabel = ""


        ourPanel = New Canvas
        ourPanel.SetValue(Canvas.TopProperty, v_t)
        ourPanel.SetValue(Canvas.LeftProperty, v_l)
        ourPanel.Background = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 255, 255, 255))
        ourPanel.SetValue(Canvas.HeightProperty, heigh)
        ourPanel.SetValue(Canvas.WidthProperty, width)

        path1 = New clipPath

        Select Case v_LineType
            Case Shield.LineTypes.None
                path1.StartPoint(10, 10, False)
                path1.addLineTo(width - 10, 10)
                ourLabel = "None"
            Case Shield.LineTypes.Angled
                ' Angled: a low run to the centre (y 15), a vertical step up to y 5, then a high
                ' run to the right edge.
                path1.StartPoint(10, 3 * heigh / 4, False)
                path1.addLineTo(width / 2, 3 * heigh / 4)
                path1.addLineTo(width / 2, 1 * heigh / 4)
                path1.addLineTo(width - 10, 1 * heigh / 4)
                ourLabel = "Angled"
            Case Shield.LineTypes.Bevilled
                ' Bevilled: the step is slanted instead. It runs from x 85 low back to x 65 high,
                ' giving the crossing diagonal.
                path1.StartPoint(10, 3 * heigh / 4, False)
                path1.addLineTo(width / 2 + 10, 3 * heigh / 4)
                path1.addLineTo(width / 2 - 10, 1 * heigh / 4)
                path1.addLineTo(width - 10, 1 * heigh / 4)
                ourLabel = "Bevilled"

            Case Shield.LineTypes.Embattled
                ' 1 to 2 ratio of vertical to horizontal
                size = 20 / 2
                ' Usable width is 150 - 20 = 130. With size 10, upto = floor(13.0) = 13. Odd
                ' values drop to 12, so there are complete low and high pairs. first = 130/12 ≈
                ' 10.83, and there are six merlons.
                upto = Math.Floor((width - 2 * 10) / size)
                If upto Mod 2 = 1 Then upto = upto - 1
                first = (width - 2 * 10) / upto
                px = 10
                ' The base line is three quarters down (y 15), and the tops of the merlons are at
                ' y 5.
                middle = 3 * heigh / 4
                path1.StartPoint(10, middle, False)
                For i = 1 To upto / 2
                    ' From the second merlon on, this drops back to the base line at px, closing
                    ' the previous merlon before the next low run.
                    If i > 1 Then path1.addLineTo(px, middle)
                    path1.addLineTo(px + first, middle)
                    path1.addLineTo(px + first, middle - size)
                    path1.addLineTo(px + first * 2, middle - size)
                    px = px + (first * 2)
                Next
                ourLabel = "Embattled"

            Case Shield.LineTypes.Dovetailed
                ' 1 to 2 ratio of vertical to horizontal
                size = 20 / 2
                upto = Math.Floor((width - 2 * 10) / size)
                If upto Mod 2 = 1 Then upto = upto - 1
                first = (width - 2 * 10) / upto
                px = 10
                middle = 3 * heigh / 4
                path1.StartPoint(10, middle, False)
                For i = 1 To upto / 2
                    If i > 1 Then path1.addLineTo(px - 2, middle)
                    path1.addLineTo(px + first + 2, middle)
                    ' The ±2 shifts slant both sides of each raised tab. A tab is first + 4 wide
                    ' at its top and first - 4 wide at its base, which gives the dovetail shape.
                    path1.addLineTo(px + first - 2, middle - size)
                    path1.addLineTo(px + first * 2 + 2, middle - size)
                    px = px + (first * 2)
                Next
                ourLabel = "Dovetailed"

            Case Shield.LineTypes.Indented
                ' 1 to 2 ratio of vertical to horizontal
                size = 20 / 2
                upto = Math.Floor((width - 2 * 10) / size)
                If upto Mod 2 = 1 Then upto = upto - 1
                first = (width - 2 * 10) / upto
                middle = 3 * heigh / 4
                path1.StartPoint(10, middle, False)
                px = 10
                ' Indented: six teeth, each rising from the base line to y 5 at px + first and
                ' falling back at px + 2*first.
                For i = 1 To upto / 2
                    path1.addLineTo(px + first, middle - size)
                    path1.addLineTo(px + first * 2, middle)
                    px = px + (first * 2)
                Next
                ourLabel = "Indented"
            Case Shield.LineTypes.Ragully
                size = 20 / 2
                upto = Math.Floor((width - 2 * 10) / size)
                If upto Mod 2 = 1 Then upto = upto - 1
                first = (width - 2 * 10) / upto
                middle = 3 * heigh / 4

                px = 10

                path1.StartPoint(10, middle, False)

                ' Ragully: each step rises diagonally to px + first, runs level to px + 2*first,
                ' then slopes back down to px + first. The next iteration returns to the base line
                ' at the new px, giving slanted teeth.
                For i = 1 To upto / 2
                    If i > 1 Then path1.addLineTo(px, middle)
                    path1.addLineTo(px + first, middle - size)
                    path1.addLineTo(px + first * 2, middle - size)
                    path1.addLineTo(px + first, middle)
                    px = px + (first * 2)
                Next


                ourLabel = "Ragully"
            Case Shield.LineTypes.Invected, Shield.LineTypes.Engrailed
                points_plus = 5
                ' floor(130/10) = 13, which drops to 12, so first ≈ 10.83. Each arc spans 2*first
                ' ≈ 21.67 and gets first as its size, so six arcs cover x 10 to 140.
                points = Math.Floor((width - 2 * 10) / (points_plus * 2))
                If points Mod 2 = 1 Then points = points - 1
                first = (width - 2 * 10) / points

                ' The two lines differ only in the arc sweep direction, which bows the arcs to
                ' opposite sides of the line y = 10.
                If v_LineType = Shield.LineTypes.Invected Then
                    sweep = SweepDirection.Counterclockwise
                Else
                    sweep = SweepDirection.Clockwise
                End If


                path1.StartPoint(10, 10, False)

                offset = 10
                For i = 1 To points / 2
                    path1.addArcTo(New Point(offset + first * 2, 10), sweep, first)
                    offset = offset + (first * 2)
                Next

                If v_LineType = Shield.LineTypes.Invected Then
                    ourLabel = "Invected"
                Else
                    ourLabel = "Engrailed"
                End If

        End Select

        ourLine = New Path
        ' getPath turns the accumulated segments into the geometry drawn by a 1-pixel black
        ' stroke.
        ourLine.Data = path1.getPath
        ourLine.Stroke = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 0, 0, 0))
        ourLine.StrokeThickness = 1
        ourPanel.Children.Add(ourLine)
        ' The Tag carries the line type, so the click handler can read which sample was chosen
        ' from the sender.
        ourPanel.Tag = v_LineType
        ourPanel.Cursor = Cursors.Hand
        AddHandler ourPanel.MouseLeftButtonUp, New MouseButtonEventHandler(AddressOf Me.SetDivisionLine)
        DivisionLinesArea.Children.Add(ourPanel)

        ourText = New TextBlock
        ' The label sits at x 160, just right of the 150-wide sample, in the panel's own
        ' coordinates.
        ourText.SetValue(Canvas.LeftProperty, width + 10)
        ourText.SetValue(Canvas.TopProperty, 0.0)
        ourText.Text = ourLabel
        ourPanel.Children.Add(ourText)
    End Sub
    ''' <summary>
    ''' Rebuilds the picker. All nine conditions test the same thing, so either all nine samples
    ''' appear, or none do and a notice appears instead. The samples are stacked 30 apart from top
    ''' 10: None at 10 and Ragully last at 250.
    ''' </summary>
    Private Sub DrawDivisionLinesSelection()
        Dim v_t As Double
        Dim v_l As Double
        Dim nullText As Boolean

        v_t = 10
        v_l = 10
        nullText = True

        ' Clearing first keeps repeated calls from stacking duplicate samples.
        DivisionLinesArea.Children.Clear()

        If m_theShield.DivisionOfField = Shield.FieldDivisions.PerPale Or m_theShield.DivisionOfField = Shield.FieldDivisions.PerFess Then
            AddDivisionSection(v_t, v_l, Shield.LineTypes.None)
            nullText = False
        End If
        If m_theShield.DivisionOfField = Shield.FieldDivisions.PerPale Or m_theShield.DivisionOfField = Shield.FieldDivisions.PerFess Then
            v_t = v_t + 30
            AddDivisionSection(v_t, v_l, Shield.LineTypes.Angled)
            nullText = False
        End If
        If m_theShield.DivisionOfField = Shield.FieldDivisions.PerPale Or m_theShield.DivisionOfField = Shield.FieldDivisions.PerFess Then
            v_t = v_t + 30
            AddDivisionSection(v_t, v_l, Shield.LineTypes.Bevilled)
            nullText = False
        End If
        If m_theShield.DivisionOfField = Shield.FieldDivisions.PerPale Or m_theShield.DivisionOfField = Shield.FieldDivisions.PerFess Then
            v_t = v_t + 30
            AddDivisionSection(v_t, v_l, Shield.LineTypes.Embattled)
            nullText = False
        End If
        If m_theShield.DivisionOfField = Shield.FieldDivisions.PerPale Or m_theShield.DivisionOfField = Shield.FieldDivisions.PerFess Then
            v_t = v_t + 30
            AddDivisionSection(v_t, v_l, Shield.LineTypes.Dovetailed)
            nullText = False
        End If
        If m_theShield.DivisionOfField = Shield.FieldDivisions.PerPale Or m_theShield.DivisionOfField = Shield.FieldDivisions.PerFess Then
            v_t = v_t + 30
            AddDivisionSection(v_t, v_l, Shield.LineTypes.Indented)
            nullText = False
        End If
        If m_theShield.DivisionOfField = Shield.FieldDivisions.PerPale Or m_theShield.DivisionOfField = Shield.FieldDivisions.PerFess Then
            v_t = v_t + 30
            AddDivisionSection(v_t, v_l, Shield.LineTypes.Invected)
            nullText = False
        End If
        If m_theShield.DivisionOfField = Shield.FieldDivisions.PerPale Or m_theShield.DivisionOfField = Shield.FieldDivisions.PerFess Then
            v_t = v_t + 30
            AddDivisionSection(v_t, v_l, Shield.LineTypes.Engrailed)
            nullText = False
        End If
        If m_theShield.DivisionOfField = Shield.FieldDivisions.PerPale Or m_theShield.DivisionOfField = Shield.FieldDivisions.PerFess Then
            v_t = v_t + 30
            AddDivisionSection(v_t, v_l, Shield.LineTypes.Ragully)
            nullText = False
        End If
        ' nullText is still true only when the division is neither per pale nor per fess.
        If nullText Then
            Dim Canvastext As TextBlock
            Canvastext = New TextBlock
            Canvastext.Text = "Partition lines are currently only available for per pale and per fess field divisions."
            Canvastext.SetValue(Canvas.WidthProperty, 200.0)
            Canvastext.TextWrapping = TextWrapping.Wrap
            Canvastext.SetValue(Canvas.TopProperty, 20.0)
            Canvastext.SetValue(Canvas.LeftProperty, 10.0)
            DivisionLinesArea.Children.Add(Canvastext)
        End If

    End Sub
#End Region
    ''' <summary>
    ''' Builds a small masoned swatch at the given position. It is a 20 by 20 square in the first
    ''' tincture, with a horizontal joint at y 7 and a vertical joint down the middle from y 7 to
    ''' the bottom, both drawn in the second tincture.
    ''' </summary>
    Private Function miniMasonedBox(v_top As Double, v_left As Double, v_tinc1 As ChargeFill.BaseTinctures, v_tinc2 As ChargeFill.BaseTinctures) As Canvas
        Dim myLine As Line
        Dim myRectangle As Rectangle
        Dim myLine2 As Line
        ' The canvas is returned through the function name. Its own size is left unset, and its
        ' children are placed from 0,0.
        miniMasonedBox = New Canvas
        miniMasonedBox.SetValue(Canvas.TopProperty, v_top)
        miniMasonedBox.SetValue(Canvas.LeftProperty, v_left)

        'fill colour
        myRectangle = New Rectangle
        myRectangle.SetValue(Canvas.TopProperty, 0.0)
        myRectangle.SetValue(Canvas.LeftProperty, 0.0)
        myRectangle.Height = 20
        myRectangle.Width = 20
        myRectangle.Fill = New SolidColorBrush(ChargeFill.GetSolidColour(v_tinc1))
        miniMasonedBox.Children.Add(myRectangle)

        'horizontal masoning line
        myLine = New Line
        myLine.X1 = 0
        myLine.X2 = 20
        myLine.Y1 = 7
        myLine.Y2 = 7
        myLine.Stroke = New SolidColorBrush(ChargeFill.GetSolidColour(v_tinc2))
        myLine.StrokeThickness = 1
        miniMasonedBox.Children.Add(myLine)


        'vertical masoning line
        myLine2 = New Line
        myLine2.X1 = 10
        myLine2.X2 = 10
        myLine2.Y1 = 7
        myLine2.Y2 = 20
        myLine2.Stroke = New SolidColorBrush(ChargeFill.GetSolidColour(v_tinc2))
        myLine2.StrokeThickness = 1
        miniMasonedBox.Children.Add(myLine2)


    End Function
#End Region
End Class
