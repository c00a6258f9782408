' Builds the shield field's divisions for the page: the outlines of each division's parts, and the
' painting of a chosen division onto a canvas. Each Draw…Selection function reads the field
' rectangle from GetRect and traces a clipPath in that rectangle's absolute coordinates, returning
' its PathGeometry. The DrawShield…/DrawArea… routines paint a division with the opposite
' approach: first a base DivisionRectangle in one fill, then rectangles or DivisionClippedArea
' shapes in the other fill. These rely on later Canvas children drawing over earlier ones.
' SetFieldDivision stores the chosen division on m_theShield, runs TidyShield so charges that no
' longer fit are flagged Deleted, then redraws.
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Browser
Imports System.Math

Partial Public Class Page
    Inherits UserControl

    ''' <summary>
    ''' Returns one of two parts of a per-cheveron field. Area 1 is everything above the chevron:
    ''' down each side to half the width, along the base arc, and up to the apex. Area 2 is the
    ''' point of the base below it. The apex sits at 0.75 of mid_h below the top, so with mid_h 120
    ''' it is 90 below r.t. Any other area value adds no points before getPath.
    ''' </summary>
    Private Function DrawPerCheveronSelection(ByVal area As Integer) As PathGeometry
        Dim cp As New clipPath
        Dim r As myRect = GetRect(utils.RectTypes.Field)

        Select Case area
            Case 1
                cp.StartPoint(r.l, r.t, True)
                ' The side edges stop at a depth of half the width, not half the height, and the
                ' base arcs use a radius of 0.75 of the width. The other curved outlines in this
                ' group use the same figures.
                cp.addLineTo(r.l, r.t + (r.w * 0.5))
                cp.addArcTo(r.l + (r.w * 0.19), r.t + (r.h * 0.82), r.w * 0.75)
                cp.addLineTo(r.l + (r.w / 2), r.t + (r.mid_h * 0.75))
                cp.addLineTo(r.l + (r.w * 0.81), r.t + (r.h * 0.82))
                cp.addArcTo(r.l + r.w, r.t + (r.w * 0.5), r.w * 0.75)
                cp.addLineTo(r.l + r.w, r.t)
            Case 2
                cp.StartPoint(r.l + (r.w * 0.19), r.t + (r.h * 0.82), True)
                cp.addArcTo(r.l + (r.w / 2), r.t + r.h, r.w * 0.75)
                cp.addArcTo(r.l + (r.w * 0.81), r.t + (r.h * 0.82), r.w * 0.75)
                cp.addLineTo(r.l + (r.w / 2), r.t + (r.mid_h * 0.75))
        End Select

        Return cp.getPath
    End Function

    ''' <summary>
    ''' Splits the field along a diagonal from the top-right corner down to the left flank at
    ''' (0.115w, 0.875w). Area 1 is the upper-left part with the straight diagonal as its edge. Area
    ''' 2 follows the curved base round to the right side and back up to the top-right corner.
    ''' </summary>
    Private Function DrawPerBendSinisterShieldSelection(ByVal v_area As Integer) As PathGeometry
        Dim cp As New clipPath
        Dim r As myRect = GetRect(utils.RectTypes.Field)

        Select Case v_area
            Case 1
                cp.StartPoint(r.l, r.t, True)
                cp.addLineTo(r.l, r.t + (r.w / 2))
                cp.addArcTo(r.l + (r.w * 0.115), r.t + (r.w * 0.875), r.w * 0.75)
                cp.addLineTo(r.l + r.w, r.t)
            Case 2
                cp.StartPoint(r.l + (r.w * 0.115), r.t + (r.w * 0.875), True)
                cp.addArcTo(r.l + (r.w / 2), r.t + r.h, r.w * 0.75)
                cp.addArcTo(r.l + (r.w), r.t + (r.w * 0.5), r.w * 0.75)
                cp.addLineTo(r.l + r.w, r.t)

        End Select

        Return cp.getPath
    End Function

    ''' <summary>
    ''' Mirror of the sinister version: the diagonal runs from the top-left corner to (0.89w, 0.88w)
    ''' on the right flank. Area 1 is the part above it, and area 2 is the left side and the curved
    ''' base below it.
    ''' </summary>
    Private Function DrawPerBendShieldSelection(ByVal v_area As Integer) As PathGeometry
        Dim cp As New clipPath
        Dim r As myRect = GetRect(utils.RectTypes.Field)

        Select Case v_area
            Case 1
                cp.StartPoint(r.l, r.t, True)
                cp.addLineTo(r.l + (r.w * 0.89), r.t + (r.w * 0.88))
                cp.addArcTo(r.l + (r.w), r.t + (r.w * 0.5), r.w * 0.75)
                cp.addLineTo(r.l + r.w, r.t)
            Case 2
                cp.StartPoint(r.l, r.t, True)
                cp.addLineTo(r.l, r.t + (r.w * 0.5))
                cp.addArcTo(r.l + (r.w / 2), r.t + r.h, r.w * 0.75)
                cp.addArcTo(r.l + (r.w * 0.89), r.t + (r.w * 0.88), r.w * 0.75)
        End Select

        Return cp.getPath
    End Function

    ''' <summary>
    ''' Area 1 is the straight-sided upper half down to mid_h. Area 2 runs from the left at mid_h,
    ''' along two arcs through the bottom point, to the right at mid_h.
    ''' </summary>
    Private Function DrawPerFessShieldSelection(ByVal v_area As Integer) As PathGeometry
        Dim cp As New clipPath
        Dim r As myRect = GetRect(utils.RectTypes.Field)

        Select Case v_area
            Case 1
                cp.StartPoint(r.l, r.t, True)
                cp.addLineTo(r.l, r.t + r.mid_h)
                cp.addLineTo(r.l + r.w, r.t + r.mid_h)
                cp.addLineTo(r.l + r.w, r.t)
            Case 2
                cp.StartPoint(r.l, r.t + r.mid_h, True)
                cp.addArcTo(r.l + (r.w / 2), r.t + r.h, r.w * 0.75)
                cp.addArcTo(r.l + r.w, r.t + r.mid_h, r.w * 0.75)
        End Select

        Return cp.getPath
    End Function

    ''' <summary>
    ''' Each area joins two diagonally opposite quarters into one outline. Area 1 holds the top-left
    ''' and bottom-right quarters, and area 2 holds the top-right and bottom-left quarters.
    ''' </summary>
    Private Function DrawQuarterlySelection(ByVal v_area As Integer) As PathGeometry
        Dim cp As New clipPath
        Dim r As myRect = GetRect(utils.RectTypes.Field)

        ' espan is the centre line. The top-left quarter reaches down to espan+2 and the
        ' bottom-right quarter reaches up to espan-2. Both meet along a 4-unit edge at x = w/2, so
        ' the two quarters form a single connected path instead of touching at one point.
        Dim espan As Double = r.mid_h

        Select Case v_area
            Case 1
                cp.StartPoint(r.l, r.t, True)
                cp.addLineTo(r.l, r.t + espan + 2)
                cp.addLineTo(r.l + r.w / 2, r.t + espan + 2)
                cp.addLineTo(r.l + r.w / 2, r.t + r.h)
                cp.addArcTo(r.l + r.w, r.t + espan - 2, r.w * 0.75)
                cp.addLineTo(r.l + r.w / 2, r.t + espan - 2)
                cp.addLineTo(r.l + r.w / 2, r.t)
            Case 2
                ' The path starts 2 units in from the left edge and just above the centre line,
                ' then arcs to the bottom point.
                cp.StartPoint(r.l + 2, r.t + espan - 2, True)
                cp.addArcTo(r.l + r.w / 2, r.t + r.h, r.w * 0.75)
                cp.addLineTo(r.l + r.w / 2, r.t + espan + 2)
                cp.addLineTo(r.l + r.w, r.t + espan + 2)
                cp.addLineTo(r.l + r.w, r.t)
                cp.addLineTo(r.l + r.w / 2, r.t)
                cp.addLineTo(r.l + r.w / 2, r.t + espan - 2)
        End Select

        Return cp.getPath
    End Function

    Private Function DrawPerPaleShieldSelection(ByVal v_area As Integer) As PathGeometry
        Dim cp As New clipPath
        Dim r As myRect = GetRect(utils.RectTypes.Field)

        Select Case v_area
            Case 1
                cp.StartPoint(r.l, r.t, True)
                cp.addLineTo(r.l, r.t + r.w * 0.5)
                cp.addArcTo(r.l + r.w / 2, r.t + r.h, r.w * 0.75)
                cp.addLineTo(r.l + r.w / 2, r.t)

            Case 2
                cp.StartPoint(r.l + r.w / 2, r.t, True)
                cp.addLineTo(r.l + r.w / 2, r.t + r.h)
                cp.addArcTo(r.l + r.w, r.t + r.w * 0.5, r.w * 0.75)
                cp.addLineTo(r.l + r.w, r.t)

        End Select

        Return cp.getPath
    End Function

    ''' <summary>
    ''' Traces the top-left quarter as a plain rectangle. It uses h/2 rather than mid_h, and has no
    ''' curve because it never reaches the base.
    ''' </summary>
    Private Function DrawQuarterSelection() As PathGeometry
        Dim cp As New clipPath
        Dim r As myRect = GetRect(utils.RectTypes.Field)

        cp.StartPoint(r.l, r.t, True)
        cp.addLineTo(r.l, r.t + (r.h / 2))
        cp.addLineTo(r.l + (r.w / 2), r.t + (r.h / 2))
        cp.addLineTo(r.l + (r.w / 2), r.t)

        Return cp.getPath
    End Function

    ''' <summary>
    ''' Traces a diagonal band from the top-left corner toward the lower right. It also takes in the
    ''' small corner triangle closed off by the final line back to (r.l, r.t).
    ''' </summary>
    Private Function DrawBendSelection() As PathGeometry
        Dim cp As New clipPath
        Dim r As myRect = GetRect(utils.RectTypes.Field)

        ' dia is (w/5)/√2, so the corner cut from (0, dia) to (dia, 0) is exactly w/5 long. For w
        ' = 200 that gives 40²/2 = 800 and √800 ≈ 28.3.
        Dim dia As Double = (r.w / 5) ^ 2
        dia = Sqrt(dia / 2)

        cp.StartPoint(r.l, r.t + dia, True)
        ' The far end of the band stops at fixed fractions of the width and height, not at a
        ' distance derived from dia.
        cp.addLineTo(r.l + (r.w * 0.83), r.t + (r.h * 0.81))
        cp.addLineTo(r.l + (r.w * 0.94), r.t + (r.h * 0.67))
        cp.addLineTo(r.l + dia, r.t)
        cp.addLineTo(r.l, r.t)

        Return cp.getPath
    End Function

    ''' <summary>
    ''' Mirror of DrawBendSelection, taken from the top-right corner. It uses the same dia offset
    ''' along the top and down the right edge, with the lower end at fixed fractions of the field.
    ''' </summary>
    Private Function DrawBendSinisterSelection() As PathGeometry
        Dim cp As New clipPath
        Dim r As myRect = GetRect(utils.RectTypes.Field)

        Dim dia As Double = (r.w / 5) ^ 2
        dia = Sqrt(dia / 2)

        cp.StartPoint(r.l + r.w, r.t, True)
        cp.addLineTo(r.l + r.w - dia, r.t)
        cp.addLineTo(r.l + (r.w * 0.068), r.t + (r.h * 0.66))
        cp.addLineTo(r.l + (r.w * 0.16), r.t + (r.h * 0.8))
        cp.addLineTo(r.l + r.w, r.t + dia)

        Return cp.getPath
    End Function

    ''' <summary>
    ''' Traces a downward-pointing triangle whose base is the middle third of the top edge. For w =
    ''' 300 it runs from 100 to 200 along the top, with its point at 150 and three quarters of the
    ''' height down.
    ''' </summary>
    Private Function DrawPileSelection() As PathGeometry
        Dim cp As New clipPath
        Dim r As myRect = GetRect(utils.RectTypes.Field)
        Dim ewid As Double = r.w / 3

        cp.StartPoint(r.l + ewid, r.t, True)
        cp.addLineTo(r.l + (r.w / 2), r.t + (r.h * 0.75))
        cp.addLineTo(r.l + ewid * 2, r.t)

        Return cp.getPath
    End Function

    Private Function DrawPaleSelection() As PathGeometry
        Dim cp As New clipPath
        Dim r As myRect = GetRect(utils.RectTypes.Field)

        ' The band is a third of the width and centred, so its left edge lands at w/2 − w/6 = w/3
        ' from r.l.
        Dim ewid As Double = r.w / 3
        Dim l As Double = r.l + (r.w / 2) - (ewid / 2)

        cp.StartPoint(l, r.t, True)
        cp.addLineTo(l, r.t + r.h)
        cp.addLineTo(l + ewid, r.t + r.h)
        cp.addLineTo(l + ewid, r.t)

        Return cp.getPath
    End Function

    Private Function DrawFessSelection() As PathGeometry
        Dim cp As New clipPath
        Dim r As myRect = GetRect(utils.RectTypes.Field)

        ' The band is a third of the height and centred on mid_h rather than h/2. With h 240 and
        ' mid_h 120, it spans from 80 to 160 below r.t.
        Dim ehit As Double = r.h / 3
        Dim t As Double = r.t + r.mid_h - (ehit / 2)

        cp.StartPoint(r.l, t, True)
        cp.addLineTo(r.l, t + ehit)
        cp.addLineTo(r.l + r.w, t + ehit)
        cp.addLineTo(r.l + r.w, t)

        Return cp.getPath
    End Function

    Private Function DrawChiefSelection() As PathGeometry
        Dim cp As New clipPath
        Dim r As myRect = GetRect(utils.RectTypes.Field)

        ' Traces the top third of the field as a rectangle.
        Dim ehit As Double = r.h / 3

        cp.StartPoint(r.l, r.t, True)
        cp.addLineTo(r.l, r.t + ehit)
        cp.addLineTo(r.l + r.w, r.t + ehit)
        cp.addLineTo(r.l + r.w, r.t)

        Return cp.getPath
    End Function

    Private Function DrawCrossSelection() As PathGeometry
        Dim cp As New clipPath
        Dim r As myRect = GetRect(utils.RectTypes.Field)
        Dim t As Double
        ' Each arm is a fifth of the field: w/5 wide for the vertical arm and h/5 tall for the
        ' horizontal arm. Both are centred on (w/2, mid_h).
        Dim ehit As Double = r.h / 5
        Dim ewid As Double = r.w / 5
        Dim l As Double = r.l + (r.w / 2) - (ewid / 2)

        t = r.t + r.mid_h - (ehit / 2)

        ' The twelve points trace the plus-shaped outline in one pass. The path starts at the
        ' upper edge of the left arm and goes round through the top, the right, the bottom and
        ' back to the left.
        cp.StartPoint(r.l, t, True)
        cp.addLineTo(l, t)
        cp.addLineTo(l, r.t)
        cp.addLineTo(l + ewid, r.t)
        cp.addLineTo(l + ewid, t)
        cp.addLineTo(r.l + r.w, t)
        cp.addLineTo(r.l + r.w, t + ehit)
        cp.addLineTo(l + ewid, t + ehit)
        cp.addLineTo(l + ewid, r.t + r.h)
        cp.addLineTo(l, r.t + r.h)
        cp.addLineTo(l, t + ehit)
        cp.addLineTo(r.l, t + ehit)

        Return cp.getPath
    End Function

    ''' <summary>
    ''' Click handler for a division choice. The sender must be a Canvas, or the assignment fails.
    ''' Its Tag must convert with CInt to a FieldDivisions value, or CInt throws. The new division
    ''' is stored first because TidyShield compares charge positions against it. The division itself
    ''' then becomes the selected screen item, number 1.
    ''' </summary>
    Public Sub SetFieldDivision(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim cnvs As Canvas = sender
        Dim d As Shield.FieldDivisions = CInt(cnvs.Tag)

        m_theShield.DivisionOfField = d
        m_selectedScreenItem.areaType = utils.ScreenAreaTypes.DivisionOfField
        m_selectedScreenItem.itemNum = 1

        ' Runs before DrawMainShield so the redraw sees the Deleted flags on charges that no
        ' longer fit the new division.
        TidyShield()
        Popup1.Visibility = Visibility.Collapsed
        DrawMainShield()
        DrawDivisionLinesSelection()
        ChangeMade()
        ShowSelection()

        EnableAllOptions()
    End Sub

    ''' <summary>
    ''' Flags charges as Deleted instead of removing them, so ChargeCount and the indexes stay the
    ''' same. Charges already deleted are skipped. A charge whose position has no group
    ''' (LocateChargePosItem returns −1) is always kept.
    ''' </summary>
    Public Sub TidyShield()
        'Clean up charges that are no longer relevant following a change in 
        'the heraldic field.

        Dim v_HO As Charge.HonourableOrdinaries = m_theShield.GetHonourableOrd(False)
        Dim v_charge As Charge
        Dim v_ChargePosId As Integer

        If m_theShield.ChargeCount > 0 Then
            For v_iCharge As Integer = 0 To m_theShield.ChargeCount - 1
                v_charge = m_theShield.GetCharge(v_iCharge)

                If v_charge.Deleted = False Then
                    v_ChargePosId = LocateChargePosItem(v_charge.Position)
                    If v_ChargePosId <> -1 Then
                        Dim v_bDelete As Boolean = False

                        ' Taken together, these two tests delete a charge whenever its group's
                        ' OnHonourableOrd differs from the shield's current ordinary. This
                        ' includes a group with None while the shield has an ordinary, and a group
                        ' tied to an ordinary when the shield has none.
                        If v_HO <> Charge.HonourableOrdinaries.None And m_oaChargePosGroups(v_ChargePosId).OnHonourableOrd <> v_HO _
                            Then v_bDelete = True

                        If v_HO = Charge.HonourableOrdinaries.None And m_oaChargePosGroups(v_ChargePosId).OnHonourableOrd <> Charge.HonourableOrdinaries.None _
                            Then v_bDelete = True

                        ' A group with FieldDivision None survives any division. A group tied to a
                        ' division is dropped as soon as the shield uses a different one.
                        If m_oaChargePosGroups(v_ChargePosId).FieldDivision <> Shield.FieldDivisions.None And m_theShield.DivisionOfField <> m_oaChargePosGroups(v_ChargePosId).FieldDivision _
                            Then v_bDelete = True

                        If v_bDelete = True Then v_charge.Deleted = True

                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Paints diagonal stripes. The whole area is first filled with the second fill, then slanted
    ''' strips of the first fill are laid over it. A count of 0 falls back to 6.
    ''' </summary>
    Private Sub DrawShieldBendy(ByRef cnvsTarget As Canvas, ByVal v_rect As myRect, _
      ByVal v_FieldColour1 As ChargeFill, ByVal v_FieldColour2 As ChargeFill, ByVal v_iDivCount As Integer)


        Dim v_w As Double
        Dim v_iDiv As Integer
        Dim cp As clipPath
        Dim v_left As Double

        If v_iDivCount = 0 Then v_iDivCount = 6

        ' Strips are 1.8 field widths divided by the count. For w 200 and count 6, v_w is 60. With
        ' Step 2, each strip starts 120 further right, so bands of equal width alternate.
        v_w = v_rect.w / v_iDivCount * 1.8

        cnvsTarget.Children.Add(DivisionRectangle(v_rect.t, v_rect.l, _
            v_rect.w, v_rect.h, v_FieldColour2, utils.ScreenAreaTypes.DivisionOfField, 2, 1, ChargeFill.FillTransform.Bend))


        For v_iDiv = 0 To v_iDivCount - 1 Step 2
            ' The strips start 0.9w to the left of the field and lean 1.2w to the right over the
            ' full height. This lets the diagonal cover the corners. For w 200, the starts are
            ' l−180, l−60 and l+60.
            v_left = v_rect.l - (v_rect.w * 0.9) + (v_iDiv * v_w)
            cp = New clipPath
            cp.StartPoint(v_left, 0, True)
            cp.addLineTo(v_left + (v_rect.w * 1.2), v_rect.h)
            cp.addLineTo(v_left + (v_rect.w * 1.2) + v_w, v_rect.h)
            cp.addLineTo(v_left + v_w, 0)

            ' With Step 2 every index is even, so this test lets every strip through.
            If (v_iDiv Mod 2) = 0 Then
                cnvsTarget.Children.Add(DivisionClippedArea(v_rect.t, v_rect.l, v_rect.w, v_rect.h, _
                                           v_FieldColour1, cp.getPath, utils.ScreenAreaTypes.DivisionOfField, 1, 1, ChargeFill.FillTransform.Bend))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Paints vertical stripes of width w/count, alternating between the two fills from the left,
    ''' with a count of 0 meaning 6. Each rectangle is the full field width, and the next one, added
    ''' later, covers everything right of its own start. For count 6 and w 180, each visible stripe
    ''' is 30 wide.
    ''' </summary>
    Private Sub DrawShieldPaly(ByRef cnvsTarget As Canvas, ByVal v_rect As myRect, _
          ByVal v_FieldColour1 As ChargeFill, ByVal v_FieldColour2 As ChargeFill, ByVal v_iDivCount As Integer)


        Dim v_w As Double
        Dim v_iDiv As Integer
        Dim v_left As Double

        If v_iDivCount = 0 Then v_iDivCount = 6

        v_w = v_rect.w / v_iDivCount



        For v_iDiv = 0 To v_iDivCount - 1
            v_left = v_rect.l + (v_w * v_iDiv)

            If (v_iDiv Mod 2) = 0 Then
                cnvsTarget.Children.Add(DivisionRectangle(v_rect.t, v_left, v_rect.w, v_rect.h, _
                                         v_FieldColour1, utils.ScreenAreaTypes.DivisionOfField, 1, 1, ChargeFill.FillTransform.None))
            Else
                cnvsTarget.Children.Add(DivisionRectangle(v_rect.t, v_left, v_rect.w, v_rect.h, _
                                         v_FieldColour2, utils.ScreenAreaTypes.DivisionOfField, 2, 1, ChargeFill.FillTransform.None))
            End If

        Next
    End Sub

    ''' <summary>
    ''' Same layering as DrawShieldPaly, turned horizontal. Each rectangle starts v_h lower and is
    ''' the full height, and the next one covers all of it below its own start.
    ''' </summary>
    Private Sub DrawShieldBarry(ByRef cnvsTarget As Canvas, ByVal v_rect As myRect, _
        ByVal v_FieldColour1 As ChargeFill, ByVal v_FieldColour2 As ChargeFill, ByVal v_iDivCount As Integer)

        Dim v_h As Double
        Dim v_iDiv As Integer
        Dim v_top As Double

        If v_iDivCount = 0 Then v_iDivCount = 6

        v_h = v_rect.h / v_iDivCount


        For v_iDiv = 0 To v_iDivCount - 1
            v_top = v_rect.t + (v_iDiv * v_h)

            If (v_iDiv Mod 2) = 0 Then
                cnvsTarget.Children.Add(DivisionRectangle(v_top, v_rect.l, _
                     v_rect.w, v_rect.h, v_FieldColour1, utils.ScreenAreaTypes.DivisionOfField, 1, 1, ChargeFill.FillTransform.None))
            Else
                cnvsTarget.Children.Add(DivisionRectangle(v_top, v_rect.l, _
                     v_rect.w, v_rect.h, v_FieldColour2, utils.ScreenAreaTypes.DivisionOfField, 2, 1, ChargeFill.FillTransform.None))
            End If

        Next
    End Sub

    ''' <summary>
    ''' The clipped shapes here use points measured from 0 rather than from v_rect.l and v_rect.t.
    ''' The rectangle's position goes to DivisionClippedArea separately. Any exception is shown in
    ''' errortext instead of being passed on.
    ''' </summary>
    Private Sub DrawShieldPerCheveron(ByRef cnvsTarget As Canvas, ByVal v_rect As myRect, _
        ByVal v_FieldColour1 As ChargeFill, ByVal v_FieldColour2 As ChargeFill)

        Dim cp As New clipPath

        Try
            cnvsTarget.Children.Add(DivisionRectangle(v_rect.t, v_rect.l, _
           v_rect.w, v_rect.h, v_FieldColour1, utils.ScreenAreaTypes.DivisionOfField, 1, 1, ChargeFill.FillTransform.None))


            ' The second fill forms a triangle from the apex, at 0.75 of mid_h, down to both
            ' bottom corners of the rectangle.
            cp.StartPoint(v_rect.w / 2, v_rect.mid_h * 0.75, True)
            cp.addLineTo(v_rect.w, v_rect.h)
            cp.addLineTo(0, v_rect.h)

            cnvsTarget.Children.Add(DivisionClippedArea(v_rect.t, v_rect.l, v_rect.w, v_rect.h, _
            v_FieldColour2, cp.getPath, utils.ScreenAreaTypes.DivisionOfField, 2, 1, ChargeFill.FillTransform.None))
        Catch ex As Exception
            errortext.Text = ex.Message & " in DrawShieldPerCheveron()"
        End Try
    End Sub

    ''' <summary>
    ''' The base takes the second fill, which stays visible only on the two side wedges. The top and
    ''' bottom wedges are drawn over it in the first fill, and both meet at (w/2, 0.9·mid_h).
    ''' </summary>
    Private Sub DrawShieldPerSaltire(ByRef cnvsTarget As Canvas, ByVal v_rect As myRect, _
       ByVal v_FieldColour1 As ChargeFill, ByVal v_FieldColour2 As ChargeFill)
        Dim cp As New clipPath, cp2 As New clipPath

        Try
            cnvsTarget.Children.Add(DivisionRectangle(v_rect.t, v_rect.l, _
            v_rect.w, v_rect.h, v_FieldColour2, utils.ScreenAreaTypes.DivisionOfField, 2, 1, ChargeFill.FillTransform.None))

            cp.StartPoint(0, 0, True)
            cp.addLineTo(v_rect.w, 0)
            cp.addLineTo(v_rect.w / 2, v_rect.mid_h * 0.9)

            cnvsTarget.Children.Add(DivisionClippedArea(v_rect.t, v_rect.l, v_rect.w, v_rect.h, _
            v_FieldColour1, cp.getPath, utils.ScreenAreaTypes.DivisionOfField, 1, 1, ChargeFill.FillTransform.None))

            cp2.StartPoint((v_rect.w / 2), v_rect.mid_h * 0.9, True)
            ' The bottom wedge reaches 0.2w past each side, so its edges continue the lines of the
            ' top wedge beyond the bottom corners.
            cp2.addLineTo(v_rect.w * 1.2, v_rect.h)
            cp2.addLineTo(-v_rect.w * 0.2, v_rect.h)

            cnvsTarget.Children.Add(DivisionClippedArea(v_rect.t, v_rect.l, v_rect.w, v_rect.h, _
            v_FieldColour1, cp2.getPath, utils.ScreenAreaTypes.DivisionOfField, 1, 1, ChargeFill.FillTransform.None))
        Catch ex As Exception
            errortext.Text = ex.Message & " in DrawShieldPerSaltire()"
        End Try
    End Sub

    Private Sub DrawShieldPerBendSinister(ByRef cnvsTarget As Canvas, ByVal v_rect As myRect, _
       ByVal v_FieldColour1 As ChargeFill, ByVal v_FieldColour2 As ChargeFill)
        Dim cp As New clipPath

        Try
            cnvsTarget.Children.Add(DivisionRectangle(v_rect.t, v_rect.l, _
            v_rect.w, v_rect.h, v_FieldColour1, utils.ScreenAreaTypes.DivisionOfField, 1, 1, ChargeFill.FillTransform.None))

            ' The triangle's diagonal drops one unit left for each unit down from the top-right
            ' corner. Its third point is at w − h, so for w 200 and h 240 it lies at x = −40, left
            ' of the field.
            cp.StartPoint(v_rect.w, 0, True)
            cp.addLineTo(v_rect.w, v_rect.h)
            cp.addLineTo(v_rect.w - (v_rect.h), v_rect.h)

            cnvsTarget.Children.Add(DivisionClippedArea(v_rect.t, v_rect.l, v_rect.w, v_rect.h, _
            v_FieldColour2, cp.getPath, utils.ScreenAreaTypes.DivisionOfField, 2, 1, ChargeFill.FillTransform.None))
        Catch ex As Exception
            errortext.Text = ex.Message & " in DrawShieldPerBendSinister()"
        End Try
    End Sub

    Private Sub DrawShieldPerBend(ByRef cnvsTarget As Canvas, ByVal v_rect As myRect, _
   ByVal v_FieldColour1 As ChargeFill, ByVal v_FieldColour2 As ChargeFill)
        Dim cp As New clipPath

        Try
            cnvsTarget.Children.Add(DivisionRectangle(v_rect.t, v_rect.l, _
            v_rect.w, v_rect.h, v_FieldColour2, utils.ScreenAreaTypes.DivisionOfField, 2, 1, ChargeFill.FillTransform.None))

            cp.StartPoint(0, 0, True)
            cp.addLineTo(v_rect.w, 0)
            ' The diagonal from the top-left corner meets the right edge at a depth equal to the
            ' width, not the height, keeping the line at 45 degrees.
            cp.addLineTo(v_rect.w, v_rect.w)

            cnvsTarget.Children.Add(DivisionClippedArea(v_rect.t, v_rect.l, v_rect.w, v_rect.h, _
            v_FieldColour1, cp.getPath, utils.ScreenAreaTypes.DivisionOfField, 1, 1, ChargeFill.FillTransform.None))
        Catch ex As Exception
            errortext.Text = ex.Message & " in DrawShieldPerBend()"
        End Try
    End Sub

    ''' <summary>
    ''' Lays the top half in the second fill and the bottom in the first. The left quarters are then
    ''' repainted in the opposite fills, so the first fill ends up top-left and bottom-right.
    ''' </summary>
    Private Sub DrawShieldQuarterly(ByRef cnvsTarget As Canvas, ByVal v_rect As myRect, _
    ByVal v_FieldColour1 As ChargeFill, ByVal v_FieldColour2 As ChargeFill)
        Dim cp1 As clipPath, cp2 As clipPath, v_r As myRect

        Try
            cnvsTarget.Children.Add(DivisionRectangle(v_rect.t, v_rect.l, _
            v_rect.w, v_rect.mid_h, v_FieldColour2, utils.ScreenAreaTypes.DivisionOfField, 2, 1, ChargeFill.FillTransform.None))

            ' This rectangle starts at mid_h but keeps the full height h, so it reaches past the
            ' bottom of the field.
            cnvsTarget.Children.Add(DivisionRectangle(v_rect.t + v_rect.mid_h, v_rect.l, _
            v_rect.w, v_rect.h, v_FieldColour1, utils.ScreenAreaTypes.DivisionOfField, 1, 1, ChargeFill.FillTransform.None))


            Dim LineTypes As myRectLinetypes

            v_r.l = 0
            v_r.t = 0
            v_r.w = v_rect.w / 2
            v_r.h = v_rect.mid_h

            ' All four edges are set to None so DrawSquare traces plain straight sides.
            LineTypes.l = Shield.LineTypes.None
            LineTypes.r = Shield.LineTypes.None
            LineTypes.t = Shield.LineTypes.None
            LineTypes.b = Shield.LineTypes.None


            cp1 = DrawSquare(v_r, LineTypes)

            cnvsTarget.Children.Add(DivisionClippedArea(v_rect.t, v_rect.l, v_rect.w / 2, _
            v_rect.mid_h, v_FieldColour1, cp1.getPath, utils.ScreenAreaTypes.DivisionOfField, 1, 1, ChargeFill.FillTransform.None))

            ' Only the height changes for the lower-left quarter. The same half-width square is
            ' reused at full height and drawn starting at mid_h.
            v_r.h = v_rect.h
            cp2 = DrawSquare(v_r, LineTypes)

            cnvsTarget.Children.Add(DivisionClippedArea(v_rect.t + v_rect.mid_h, v_rect.l, v_rect.w / 2, _
            v_rect.h, v_FieldColour2, cp2.getPath, utils.ScreenAreaTypes.DivisionOfField, 2, 1, ChargeFill.FillTransform.None))
        Catch ex As Exception
            errortext.Text = ex.Message & " in DrawShieldQuarterly()"
        End Try
    End Sub

    ''' <summary>
    ''' Fills the area with the second fill, then clips the upper half from DrawSquare in the first
    ''' fill over it. When v_bFullDetail is set, the dividing edge takes the shield's FieldLineType.
    ''' Otherwise every edge is straight.
    ''' </summary>
    Private Sub DrawAreaPerFess(ByRef cnvsTarget As Canvas, ByVal v_rect As myRect, _
     ByVal v_Fill1 As ChargeFill, ByVal v_Fill2 As ChargeFill, ByVal v_bFullDetail As Boolean)

        Try
            Dim cp As clipPath


            cnvsTarget.Children.Add(DivisionRectangle(v_rect.t, v_rect.l, _
            v_rect.w, v_rect.h, v_Fill2, utils.ScreenAreaTypes.DivisionOfField, 2, 1, ChargeFill.FillTransform.None))

            Dim LineTypes As myRectLinetypes
            Dim v_r As myRect

            v_r.l = 0
            v_r.t = 0
            v_r.w = v_rect.w
            v_r.h = v_rect.mid_h


            LineTypes.l = Shield.LineTypes.None
            LineTypes.r = Shield.LineTypes.None
            LineTypes.t = Shield.LineTypes.None
            LineTypes.b = Shield.LineTypes.None


            If v_bFullDetail = True Then LineTypes.b = m_theShield.FieldLineType
            cp = DrawSquare(v_r, LineTypes)

            cnvsTarget.Children.Add(DivisionClippedArea(v_rect.t, v_rect.l, _
            v_rect.w, v_rect.h, v_Fill1, cp.getPath, utils.ScreenAreaTypes.DivisionOfField, 1, 1, ChargeFill.FillTransform.None))


        Catch ex As Exception
            errortext.Text = ex.Message & " in DrawShieldPerFess()"
        End Try
    End Sub

    ''' <summary>
    ''' Fills the whole area with one fill as item 1.
    ''' </summary>
    Private Sub DrawAreaNone(ByRef cnvsTarget As Canvas, ByVal v_rect As myRect, ByVal v_fill As ChargeFill)

        cnvsTarget.Children.Add(DivisionRectangle(v_rect.t, v_rect.l, _
        v_rect.w, v_rect.h, v_fill, utils.ScreenAreaTypes.DivisionOfField, 1, 1, ChargeFill.FillTransform.None))
    End Sub


    ''' <summary>
    ''' Fills the area with the second fill, then clips the left half in the first fill over it.
    ''' Only its right edge, the dividing line, takes FieldLineType, and only when v_bFullDetail is
    ''' set. This routine has no Try/Catch, so errors pass to the caller.
    ''' </summary>
    Private Sub DrawAreaPerPale(ByRef cnvsTarget As Canvas, ByVal v_rect As myRect, _
      ByVal v_FieldFill1 As ChargeFill, ByVal v_FieldFill2 As ChargeFill, ByVal v_bFullDetail As Boolean)
        Dim cp As clipPath
        Dim LineTypes As myRectLinetypes

        cnvsTarget.Children.Add(DivisionRectangle(v_rect.t, v_rect.l, _
        v_rect.w, v_rect.h, v_FieldFill2, utils.ScreenAreaTypes.DivisionOfField, 2, 1, ChargeFill.FillTransform.None))

        Dim v_r As myRect

        v_r.l = 0
        v_r.t = 0
        v_r.w = v_rect.w / 2
        v_r.h = v_rect.h

        LineTypes.l = Shield.LineTypes.None
        LineTypes.r = Shield.LineTypes.None
        LineTypes.t = Shield.LineTypes.None
        LineTypes.b = Shield.LineTypes.None


        If v_bFullDetail = True Then LineTypes.r = m_theShield.FieldLineType
        cp = DrawSquare(v_r, LineTypes)

        cnvsTarget.Children.Add(DivisionClippedArea(v_rect.t, v_rect.l, _
        v_rect.w, v_rect.h, v_FieldFill1, cp.getPath, utils.ScreenAreaTypes.DivisionOfField, 1, 1, ChargeFill.FillTransform.None))
    End Sub
End Class
