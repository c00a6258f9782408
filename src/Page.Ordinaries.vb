' Builds the shapes of ordinaries and sub-ordinaries on a shield canvas, plus the outlines used to
' mark them on the selection layer. DrawOrdinary picks one drawing method per shape from the
' charge's type and sub-type. Each of those methods gets its bounding rect from GetRect and traces
' a polygon with clipPath in coordinates local to that rect. It then hands the path to
' DivisionClippedArea, whose result is added to the target canvas as a Charge area carrying the
' charge index. The selection functions instead return PathGeometry in absolute field coordinates,
' and AddShieldOutlinePath supplies the shield's curved outline for the bordure and orle; gyronny
' division and sub-ordinary detail layers taken from the page resources are drawn here too.
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports System.Windows
Imports System.Windows.Media.Animation


Imports System.Windows.Shapes
Imports System.Windows.Controls

Imports System
Imports System.Linq

Imports System.Windows.Input
Imports System.Windows.Browser
Imports ShieldDesigner.Charge


Partial Public Class Page
    Inherits UserControl

    ''' <summary>
    ''' Routes a charge to its drawing method by Type, then by the ordinary or sub-ordinary kind.
    ''' Only Bend, BendSinister and Cheveron receive v_bIsCharged, which makes them wider. A kind
    ''' with no Case here, such as a Cross whose Diminutive is neither Standard nor Pierced, adds
    ''' nothing to the canvas.
    ''' </summary>
    Private Sub DrawOrdinary(ByRef cnvsTarget As Canvas, v_rectType As utils.RectTypes, v_Charge As Charge, v_iChargeIndex As Integer, Optional ByVal v_bIsCharged As Boolean = False)

        Select Case v_Charge.Type
            Case Charge.ChargeType.HonourableOrdinary
                Select Case v_Charge.HonourableOrdinaryType

                    Case Charge.HonourableOrdinaries.Chief
                        DrawTheChief(cnvsTarget, v_rectType, v_Charge.Fill1, v_iChargeIndex)

                    Case Charge.HonourableOrdinaries.Pale
                        DrawThePale(cnvsTarget, v_rectType, v_Charge.Fill1, v_iChargeIndex)

                    Case Charge.HonourableOrdinaries.Fess
                        DrawTheFess(cnvsTarget, v_rectType, v_Charge.Fill1, v_iChargeIndex)

                    Case Charge.HonourableOrdinaries.Cross
                        Select Case v_Charge.Diminutive
                            Case utils.DiminuitiveOfCross.Standard
                                DrawTheCross(cnvsTarget, v_rectType, v_Charge.Fill1, v_iChargeIndex)
                            Case utils.DiminuitiveOfCross.Pierced
                                DrawTheCrossPierced(cnvsTarget, v_rectType, v_Charge.Fill1, v_iChargeIndex)
                        End Select
                    Case Charge.HonourableOrdinaries.Bend
                        DrawTheBend(cnvsTarget, v_rectType, v_Charge.Fill1, v_iChargeIndex, v_bIsCharged)
                    Case Charge.HonourableOrdinaries.BendSinister
                        DrawTheBendSinister(cnvsTarget, v_rectType, v_Charge.Fill1, v_iChargeIndex, v_bIsCharged)

                    Case Charge.HonourableOrdinaries.Saltire
                        DrawTheSaltire(cnvsTarget, v_rectType, v_Charge.Fill1, v_iChargeIndex)
                    Case Charge.HonourableOrdinaries.Cheveron
                        DrawTheCheveron(cnvsTarget, v_rectType, v_Charge.Fill1, v_iChargeIndex, v_bIsCharged)

                    Case Charge.HonourableOrdinaries.Quarter
                        DrawTheQuarter(cnvsTarget, v_rectType, v_Charge.Fill1, v_iChargeIndex)

                    Case Charge.HonourableOrdinaries.Pile
                        DrawThePile(cnvsTarget, v_rectType, v_Charge.Fill1, v_iChargeIndex)

                End Select
            Case Charge.ChargeType.SubOrdinary
                Select Case v_Charge.SubOrdinaryType
                    Case Charge.SubOrdinaries.Bordure
                        DrawTheBordure(cnvsTarget, v_rectType, v_Charge.Fill1, v_iChargeIndex)
                    Case Charge.SubOrdinaries.Orle
                        DrawTheOrle(cnvsTarget, v_rectType, v_Charge.Fill1, v_iChargeIndex)
                    ' Every sub-ordinary other than Bordure and Orle goes to the generic
                    ' DrawSubOrd, the only call here that also passes the charge's Position.
                    Case Else
                        DrawSubOrd(v_Charge.SubOrdinaryType, cnvsTarget, v_rectType, v_Charge.Fill1, v_iChargeIndex, v_Charge.Position)
                End Select

        End Select
    End Sub
    ''' <summary>
    ''' Uses the same bars as DrawTheCross, but all four arms are widened by 2. The path then runs
    ''' round the central square in the opposite direction, which leaves the centre open.
    ''' </summary>
    Private Sub DrawTheCrossPierced(ByRef cnvsTarget As Canvas, v_rectType As utils.RectTypes, v_chargeFill As ChargeFill, v_iChargeIndex As Integer)
        ' Pierced Cross
        Dim rect As myRect = GetRect(v_rectType)
        Dim clip As clipPath
        ' Bars are sized as in the plain cross. With rect.w = 150 the upright is 30 wide at x 60
        ' to 90, so the widened outer edge runs from 58 to 92 while the inner square keeps 60 to
        ' 90.
        Dim fBarWidth As Double = rect.w / 5
        Dim fBarLeft As Double = (rect.w / 2) - (fBarWidth / 2)
        Dim fBarHeight As Double = rect.h / 5
        Dim fBarTop As Double = rect.mid_h - (fBarHeight / 2)

        clip = New clipPath
        clip.StartPoint(fBarLeft - 2, 0, True)
        clip.addLineTo(fBarLeft + fBarWidth + 2, 0)
        clip.addLineTo(fBarLeft + fBarWidth + 2, fBarTop - 2)
        clip.addLineTo(rect.w, fBarTop - 2)
        clip.addLineTo(rect.w, fBarTop + fBarHeight + 2)
        clip.addLineTo(fBarLeft + fBarWidth + 2, fBarTop + fBarHeight + 2)
        clip.addLineTo(fBarLeft + fBarWidth + 2, rect.h)
        clip.addLineTo(fBarLeft - 2, rect.h)
        clip.addLineTo(fBarLeft - 2, fBarTop + fBarHeight + 2)
        clip.addLineTo(0, fBarTop + fBarHeight + 2)
        clip.addLineTo(0, fBarTop - 2)
        clip.addLineTo(fBarLeft - 2, fBarTop - 2)
        ' Once the outer outline is back at the left of the centre, the path steps down 2 to the
        ' inner square's corner, traces that square, and ends back on the outer column at fBarTop.
        clip.addLineTo(fBarLeft - 2, fBarTop)
        clip.addLineTo(fBarLeft, fBarTop)
        clip.addLineTo(fBarLeft, fBarTop + fBarHeight)
        clip.addLineTo(fBarLeft + fBarWidth, fBarTop + fBarHeight)
        clip.addLineTo(fBarLeft + fBarWidth, fBarTop)
        clip.addLineTo(fBarLeft - 2, fBarTop)

        cnvsTarget.Children.Add(DivisionClippedArea(rect.t, rect.l, rect.w, rect.h, v_chargeFill, clip.getPath, utils.ScreenAreaTypes.Charge, v_iChargeIndex, 1, ChargeFill.FillTransform.None))

    End Sub

    Private Sub DrawTheCross(ByRef cnvsTarget As Canvas, v_rectType As utils.RectTypes, v_chargeFill As ChargeFill, v_iChargeIndex As Integer)
        ' Plain Cross
        Dim rect As myRect = GetRect(v_rectType)
        Dim clip As clipPath
        ' Each bar is a fifth of the rect: with 150 by 180 the upright spans x 60 to 90 and the
        ' cross-bar is 36 tall. The horizontal centre uses w / 2 but the vertical centre uses
        ' mid_h, so with mid_h = 90 the cross-bar runs from 72 to 108.
        Dim fBarWidth As Double = rect.w / 5
        Dim fBarLeft As Double = (rect.w / 2) - (fBarWidth / 2)
        Dim fBarHeight As Double = rect.h / 5
        Dim fBarTop As Double = rect.mid_h - (fBarHeight / 2)

        clip = New clipPath
        ' Twelve corners are traced clockwise from the top-left of the upright, in coordinates
        ' local to the rect. DivisionClippedArea places the result and takes top before left.
        clip.StartPoint(fBarLeft, 0, True)
        clip.addLineTo(fBarLeft + fBarWidth, 0)
        clip.addLineTo(fBarLeft + fBarWidth, fBarTop)
        clip.addLineTo(rect.w, fBarTop)
        clip.addLineTo(rect.w, fBarTop + fBarHeight)
        clip.addLineTo(fBarLeft + fBarWidth, fBarTop + fBarHeight)
        clip.addLineTo(fBarLeft + fBarWidth, rect.h)
        clip.addLineTo(fBarLeft, rect.h)
        clip.addLineTo(fBarLeft, fBarTop + fBarHeight)
        clip.addLineTo(0, fBarTop + fBarHeight)
        clip.addLineTo(0, fBarTop)
        clip.addLineTo(fBarLeft, fBarTop)

        cnvsTarget.Children.Add(DivisionClippedArea(rect.t, rect.l, rect.w, rect.h, v_chargeFill, clip.getPath, utils.ScreenAreaTypes.Charge, v_iChargeIndex, 1, ChargeFill.FillTransform.None))

    End Sub

    Private Sub DrawTheBend(ByRef cnvsTarget As Canvas, v_rectType As utils.RectTypes, v_chargeFill As ChargeFill, v_iChargeIndex As Integer, Optional ByVal v_bIsCharged As Boolean = False)
        Dim rect As myRect = GetRect(v_rectType)
        Dim clip As clipPath
        Dim w As Double
        clip = New clipPath
        If v_bIsCharged Then
            ' w is the bar size divided by √2, about 0.236 of rect.w when the bend carries charges
            ' and 0.141 otherwise. For rect.w = 150 that gives 35.4 or 21.2.
            w = Math.Sqrt(((rect.w / 3) ^ 2) / 2)
        Else
            w = Math.Sqrt(((rect.w / 5) ^ 2) / 2)
        End If

        ' The band starts w wide along the top and w deep down the left edge. Its lower end lands
        ' beyond the right edge, between rect.w + 0.5w and rect.w + 2.5w, so it runs off the side
        ' instead of ending in the bottom-right corner. With rect.w = 150, uncharged, the bottom
        ' points are at about 160.6 and 203.0.
        clip.StartPoint(0, 0, True)
        clip.addLineTo(w, 0)
        clip.addLineTo(rect.w + (w * 2.5), rect.h)
        clip.addLineTo(rect.w + (w * 0.5), rect.h)
        clip.addLineTo(0, w)

        ' Unlike most shapes here, the bend passes FillTransform.Bend rather than None.
        cnvsTarget.Children.Add(DivisionClippedArea(rect.t, rect.l, rect.w, rect.h, v_chargeFill, clip.getPath, utils.ScreenAreaTypes.Charge, v_iChargeIndex, 1, ChargeFill.FillTransform.Bend))
    End Sub

    Private Sub DrawThePile(ByRef cnvsTarget As Canvas, v_rectType As utils.RectTypes, v_chargeFill As ChargeFill, v_iChargeIndex As Integer)
        Dim rect As myRect = GetRect(v_rectType)
        Dim clip As clipPath
        Dim w As Double
        clip = New clipPath
        ' The pile is a triangle whose base is the middle third of the top edge and whose point
        ' sits at three quarters of the height. With 150 by 180 its corners are (50, 0), (75, 135)
        ' and (100, 0).
        w = rect.w / 3

        clip.StartPoint(w, 0, True)
        clip.addLineTo(rect.w / 2, rect.h * 0.75)
        clip.addLineTo(w * 2, 0)
        cnvsTarget.Children.Add(DivisionClippedArea(rect.t, rect.l, rect.w, rect.h, v_chargeFill, clip.getPath, utils.ScreenAreaTypes.Charge, v_iChargeIndex, 1, ChargeFill.FillTransform.None))


    End Sub

    Private Sub DrawTheQuarter(ByRef cnvsTarget As Canvas, v_rectType As utils.RectTypes, v_chargeFill As ChargeFill, v_iChargeIndex As Integer)
        Dim rect As myRect = GetRect(v_rectType)
        Dim clip As clipPath
        clip = New clipPath

        ' The top-left quarter is split at h / 2 rather than mid_h, so with 150 by 180 it covers x
        ' 0 to 75 and y 0 to 90.
        clip.StartPoint(0, 0, True)
        clip.addLineTo(0, rect.h / 2)
        clip.addLineTo(rect.w / 2, rect.h / 2)
        clip.addLineTo(rect.w / 2, 0)
        cnvsTarget.Children.Add(DivisionClippedArea(rect.t, rect.l, rect.w, rect.h, v_chargeFill, clip.getPath, utils.ScreenAreaTypes.Charge, v_iChargeIndex, 1, ChargeFill.FillTransform.None))


    End Sub

    Private Sub DrawTheCheveron(ByRef cnvsTarget As Canvas, v_rectType As utils.RectTypes, v_chargeFill As ChargeFill, v_iChargeIndex As Integer, v_bIsCharged As Boolean)
        Dim rect As myRect = GetRect(v_rectType)
        Dim clip As clipPath
        Dim w As Double

        clip = New clipPath

        If v_bIsCharged Then
            ' w is a quarter of rect.w over √2 when charged and a fifth otherwise, about 26.5 or
            ' 21.2 for rect.w = 150.
            w = Math.Sqrt(((rect.w / 4) ^ 2) / 2)
        Else
            w = Math.Sqrt(((rect.w / 5) ^ 2) / 2)
        End If
        ' The outer inverted V peaks 2w above mid_h, and its legs land 2w beyond each side at the
        ' base. The inner V peaks at mid_h and meets the base at the corners. The band between
        ' them is 2w thick on the centre line, about 42.4 when uncharged at rect.w = 150.
        clip.StartPoint(rect.w / 2, rect.mid_h - (w * 2), True)
        clip.addLineTo(rect.w + (w * 2), rect.h)
        clip.addLineTo(rect.w, rect.h)
        clip.addLineTo(rect.w / 2, rect.mid_h)
        clip.addLineTo(0, rect.h)
        clip.addLineTo(-(w * 2), rect.h)
        cnvsTarget.Children.Add(DivisionClippedArea(rect.t, rect.l, rect.w, rect.h, v_chargeFill, clip.getPath, utils.ScreenAreaTypes.Charge, v_iChargeIndex, 1, ChargeFill.FillTransform.None))

    End Sub ' Draw Cheveron

    Private Sub DrawTheBendSinister(ByRef cnvsTarget As Canvas, v_rectType As utils.RectTypes, v_chargeFill As ChargeFill, v_ichargeIndex As Integer, v_bIsCharged As Boolean)
        Dim rect As myRect = GetRect(v_rectType)
        Dim clip As clipPath
        Dim w As Double
        clip = New clipPath
        If v_bIsCharged Then
            w = Math.Sqrt(((rect.w / 3) ^ 2) / 2)
        Else
            w = Math.Sqrt(((rect.w / 5) ^ 2) / 2)
        End If
        ' This is the bend mirrored about the vertical centre line: the same five corners, each x
        ' replaced by rect.w minus x, traced from the right edge w down. The band therefore leaves
        ' past the left side, between -0.5w and -2.5w.
        clip.StartPoint(rect.w, w, True)
        clip.addLineTo(-(w * 0.5), rect.h)
        clip.addLineTo(-(w * 2.5), rect.h)
        clip.addLineTo(rect.w - w, 0)
        clip.addLineTo(rect.w, 0)
        cnvsTarget.Children.Add(DivisionClippedArea(rect.t, rect.l, rect.w, rect.h, v_chargeFill, clip.getPath, utils.ScreenAreaTypes.Charge, v_ichargeIndex, 1, ChargeFill.FillTransform.Sinister))
    End Sub ' Draw Bend Sinister

    ''' <summary>
    ''' Outline of an uncharged cheveron for the selection layer, in absolute coordinates offset by
    ''' the Field rect's l and t, whatever rect the charge was drawn in. The points are fixed
    ''' fractions of the field, except the inner apex, which sits w below h / 2. The lower ends
    ''' close with arcs of radius 0.75 × rect.w, the radius AddShieldOutlinePath gives the shield
    ''' base, so they follow the bottom of the shield.
    ''' </summary>
    Private Function DrawCheveronSelection() As PathGeometry
        Dim clip As New clipPath
        Dim rect As myRect = GetRect(utils.RectTypes.Field)
        Dim w As Double = Math.Sqrt(((rect.w / 5) ^ 2) / 2)

        clip.StartPoint(rect.l + (rect.w / 2), rect.t + (rect.h * 0.34), True)
        clip.addLineTo(rect.l + (rect.w * 0.883), rect.t + (rect.h * 0.725))
        clip.addArcTo(New Point(rect.l + (rect.w * 0.73), rect.t + (rect.h * 0.88)), SweepDirection.Clockwise, (rect.w * 0.75))
        clip.addLineTo(rect.l + (rect.w / 2), rect.t + (rect.h / 2) + w)
        clip.addLineTo(rect.l + (rect.w * 0.265), rect.t + (rect.h * 0.88))
        clip.addArcTo(New Point(rect.l + (rect.w * 0.11), rect.t + (rect.h * 0.725)), SweepDirection.Clockwise, (rect.w * 0.75))

        Return clip.getPath()

    End Function

    ''' <summary>
    ''' Outline of the saltire for the selection layer, in absolute field coordinates, with w taken
    ''' as in DrawTheSaltire. The path runs clockwise round the X. It crosses both top corners and
    ''' the notch between the upper arms at 0.27 of the height, goes down the right arm and along a
    ''' shield-base arc, rises to the notch between the lower arms at 0.57, then comes back round
    ''' the left arm.
    ''' </summary>
    Private Function DrawSaltireSelection() As PathGeometry
        Dim clip As New clipPath
        Dim rect As myRect = GetRect(utils.RectTypes.Field)
        Dim w As Double = Math.Sqrt(((rect.w / 4) ^ 2) / 2)

        clip.StartPoint(rect.l, rect.t, True)
        clip.addLineTo(rect.l + w, rect.t)
        clip.addLineTo(rect.l + rect.w / 2, rect.t + (rect.h * 0.27))
        clip.addLineTo(rect.l + rect.w - w, rect.t)
        clip.addLineTo(rect.l + rect.w, rect.t)
        clip.addLineTo(rect.l + rect.w, rect.t + w)
        clip.addLineTo(rect.l + (rect.w / 2) + w, rect.t + (rect.h * 0.42))
        clip.addLineTo(rect.l + (rect.w * 0.95), rect.t + (rect.h * 0.62))
        clip.addArcTo(New Point(rect.l + (rect.w * 0.82), rect.t + (rect.h * 0.83)), SweepDirection.Clockwise, (rect.w * 0.75))
        clip.addLineTo(rect.l + (rect.w * 0.5), rect.t + (rect.h * 0.57))
        clip.addLineTo(rect.l + (rect.w * 0.19), rect.t + (rect.h * 0.83))
        clip.addArcTo(New Point(rect.l + (rect.w * 0.055), rect.t + (rect.h * 0.64)), SweepDirection.Clockwise, (rect.w * 0.75))
        clip.addLineTo(rect.l + (rect.w / 2) - w, rect.t + (rect.h * 0.42))
        clip.addLineTo(rect.l, rect.t + w)

        Return clip.getPath()

    End Function


    Private Sub DrawTheSaltire(ByRef cnvsTarget As Canvas, v_rectType As utils.RectTypes, v_chargeFill As ChargeFill, v_iChargeIndex As Integer)
        Dim rect As myRect = GetRect(v_rectType)
        ' Both arms share w, a quarter of rect.w over √2. That is about 26.5 for rect.w = 150,
        ' between an uncharged and a charged bend.
        Dim w As Double = Math.Sqrt(((rect.w / 4) ^ 2) / 2)
        Dim rightClip As clipPath
        Dim leftClip As clipPath

        rightClip = New clipPath
        leftClip = New clipPath

        ' The sinister arm is traced like DrawTheBendSinister, but its base points sit at -0.25w
        ' and -2.25w, a quarter w nearer the edge than a bend's.
        rightClip.StartPoint(rect.w, w, True)
        rightClip.addLineTo(-w * 0.25, rect.h)
        rightClip.addLineTo(-w * 2.25, rect.h)
        rightClip.addLineTo(rect.w - w, 0)
        rightClip.addLineTo(rect.w, 0)

        ' The two arms are added as separate children, each tagged with the same charge index.
        ' Both use FillTransform.None, unlike the single bends.
        cnvsTarget.Children.Add(DivisionClippedArea(rect.t, rect.l, rect.w, rect.h, v_chargeFill, rightClip.getPath, utils.ScreenAreaTypes.Charge, v_iChargeIndex, 1, ChargeFill.FillTransform.None))


        ' The other arm matches DrawTheBend's outline, with the same 0.25w and 2.25w offsets past
        ' the right edge.
        leftClip.StartPoint(0, 0, True)
        leftClip.addLineTo(w, 0)
        leftClip.addLineTo(rect.w + (w * 2.25), rect.h)
        leftClip.addLineTo(rect.w + (w * 0.25), rect.h)
        leftClip.addLineTo(0, w)

        cnvsTarget.Children.Add(DivisionClippedArea(rect.t, rect.l, rect.w, rect.h, v_chargeFill, leftClip.getPath, utils.ScreenAreaTypes.Charge, v_iChargeIndex, 1, ChargeFill.FillTransform.None))


    End Sub '  draw saltire

    Private Sub DrawTheChief(ByRef cnvsTarget As Canvas, v_rectType As utils.RectTypes, v_chargeFill As ChargeFill, v_iChargeIndex As Integer)
        ' bar cut into top of shield
        Dim rect As myRect = GetRect(v_rectType)
        Dim clip As clipPath

        ' The chief is the top third: for h = 180, a band 60 tall across the full width, built as
        ' a local rectangle with every edge LineTypes.None.
        Dim fBarHeight As Double = rect.h / 3
        Dim square As New myRect
        Dim lineType As myRectLinetypes

        square.l = 0
        square.t = 0
        square.w = rect.w
        square.h = fBarHeight


        lineType.l = Shield.LineTypes.None
        lineType.r = Shield.LineTypes.None
        lineType.t = Shield.LineTypes.None
        lineType.b = Shield.LineTypes.None


        clip = DrawSquare(square, lineType)

        ' The height passed is fBarHeight, not rect.h, so the clipped area spans only the band at
        ' the top of the rect.
        cnvsTarget.Children.Add(DivisionClippedArea(rect.t, rect.l, rect.w, fBarHeight, v_chargeFill, clip.getPath, utils.ScreenAreaTypes.Charge, v_iChargeIndex, 1, ChargeFill.FillTransform.None))

    End Sub '  draw Chief

    Private Sub DrawTheFess(ByRef cnvsTarget As Canvas, v_rectType As utils.RectTypes, v_chargeFill As ChargeFill, v_iChargeIndex As Integer)
        Dim fBarHeight As Double
        Dim rect As myRect = GetRect(v_rectType)

        ' The fess is a third of the height, centred on mid_h. It needs no clip path because
        ' DivisionRectangle takes its top directly, so unlike the other shapes here the top
        ' includes rect.t. With t = 0, h = 180 and mid_h = 90 it spans 60 to 120.
        fBarHeight = rect.h / 3

        Dim fBarTop As Double = rect.t + rect.mid_h - (fBarHeight / 2)
        cnvsTarget.Children.Add(DivisionRectangle(fBarTop, rect.l, rect.w, fBarHeight, v_chargeFill, utils.ScreenAreaTypes.Charge, v_iChargeIndex, 1, ChargeFill.FillTransform.None))

    End Sub '  draw fess

    ''' <summary>
    ''' Appends one shield outline. The sides drop straight to a depth of half the width, not the
    ''' height, and the base is two arcs of radius 0.75 × width meeting at the bottom centre. For a
    ''' width of 150 the sides run 75 down and the arcs have radius 112.5. With v_bFirstPointStart
    ''' False, a line to the top-left joins the current figure instead of starting a new one.
    ''' </summary>
    Private Sub AddShieldOutlinePath(ByRef r_clip As clipPath, v_rect As myRect, Optional ByVal v_bFirstPointStart As Boolean = True, Optional ByVal v_Reverse As Boolean = False)
        ' Deals with an outline of any shield, with a single outline. Will not cope with multiple outlines

        If v_bFirstPointStart Then
            r_clip.StartPoint(v_rect.l, v_rect.t, True)
        Else
            r_clip.addLineTo(v_rect.l, v_rect.t)
        End If

        ' The plain branch goes down the left side, round the base and up to the top-right.
        ' Reverse winds the same outline the other way: along the top, down the right side, then
        ' both arcs back to the left side with an explicit clockwise sweep.
        If Not v_Reverse Then
            r_clip.addLineTo(v_rect.l, v_rect.t + (v_rect.w * 0.5))

            ' left bottom curve
            r_clip.addArcTo(v_rect.l + (v_rect.w / 2), v_rect.t + v_rect.h, (v_rect.w * 0.75))

            ' left right curve
            r_clip.addArcTo(v_rect.l + v_rect.w, v_rect.t + (v_rect.w * 0.5), (v_rect.w * 0.75))


            r_clip.addLineTo(v_rect.l + v_rect.w, v_rect.t)
        Else
            ' Basically reverse the drawing of the shape
            r_clip.addLineTo(v_rect.l + v_rect.w, v_rect.t)

            r_clip.addLineTo(v_rect.l + v_rect.w, v_rect.t + (v_rect.w * 0.5))
            ' left bottom curve
            r_clip.addArcTo(New Point(v_rect.l + (v_rect.w / 2), v_rect.t + v_rect.h), SweepDirection.Clockwise, (v_rect.w * 0.75))
            r_clip.addArcTo(New Point(v_rect.l, v_rect.t + (v_rect.w * 0.5)), SweepDirection.Clockwise, (v_rect.w * 0.75))
        End If
    End Sub


    Private Function ShieldPointOffset(v_rectType As utils.RectTypes, v_iShieldPos As Integer) As Point
        Dim pt As New Point

        Return pt
    End Function

#Region "Shield Selection functions "

    ''' <summary>
    ''' Draws one selection outline for each position in the charge-position group found for
    ''' v_iShieldPos, indexed from 1 to Count. LocateChargePosItem gives -1 when there is no group,
    ''' and then nothing is drawn.
    ''' </summary>
    Private Sub DrawSubOrdSelection(v_type As Charge.SubOrdinaries, v_rectType As utils.RectTypes, v_iShieldPos As Integer)

        ' Draw an ordinary, with clip applied.
        Dim iPosIndex, iChilIndex As Integer
        iPosIndex = LocateChargePosItem(v_iShieldPos)
        Dim clip As clipPath
        Dim Shape As PathGeometry
        Dim pt, offset As Point
        Dim p1 As Path
        Dim rRect As myRect
        Dim rTransform As RotateTransform
        Dim trans As TranslateTransform
        Dim tg As TransformGroup


        If iPosIndex <> -1 Then
            For iChilIndex = 1 To m_oaChargePosGroups(iPosIndex).Count
                pt = m_oaChargePosGroups(iPosIndex)(iChilIndex).GetPoint
                rRect = GetRect(v_rectType)
                offset = ChargePosToShieldPos(pt, rRect)

                ' The template geometry is read from the page resources under "SubOrd" joined with
                ' the type, then scaled by this position's ScaleX and ScaleY.
                Shape = Me.Resources("SubOrd" & v_type)
                clip = CopyPath(Shape, v_rectType, m_oaChargePosGroups(iPosIndex)(iChilIndex).ScaleX, m_oaChargePosGroups(iPosIndex)(iChilIndex).ScaleY, 0, True, False)

                p1 = New Path

                SetSelectPathStyle(p1)

                p1.Data = clip.getPath

                ' Apply translateTransfrom 
                tg = New TransformGroup
                trans = New TranslateTransform
                rTransform = New RotateTransform

                ' The rotation is put in the group before the translation, so the shape turns
                ' about its own origin and is then moved into place. In the other order it would
                ' swing about the canvas origin. A zero rotation adds no transform.
                If m_oaChargePosGroups(iPosIndex)(iChilIndex).Rotation <> 0 Then
                    rTransform.CenterX = 0
                    rTransform.CenterY = 0
                    rTransform.Angle = m_oaChargePosGroups(iPosIndex)(iChilIndex).Rotation
                    tg.Children.Add(rTransform)
                End If

                ' The offset from ChargePosToShieldPos is relative to the shield, so the shield's
                ' own left and top are added to place the outline on SelectionArea.
                trans.X = offset.X + m_dblShieldLeft
                trans.Y = offset.Y + m_dblShieldTop
                tg.Children.Add(trans)
                p1.Data.Transform = tg

                SelectionArea.Children.Add(p1)

            Next


        End If



    End Sub

    ''' <summary>
    ''' Two nested shield outlines; the gap between them, a fifteenth of the field width, is the
    ''' orle. For w = 150, fOuter is 130 at an inset of 10 and fInner is 110 at an inset of 20, so
    ''' each fills the width as 1 + 13 + 1 and 2 + 11 + 2 fifteenths.
    ''' </summary>
    Private Function DrawOrleSelection() As PathGeometry
        ' Outer Outline 12.51mm from edge
        ' Inner Outline 14.51mm from edge
        Dim fOuter, fInner, fScale As Double
        Dim clip As New clipPath
        Dim rOuter, rInner, rField As myRect

        rField = GetRect(utils.RectTypes.Field)
        fScale = rField.w / 15

        fOuter = (rField.w * 13) / 15
        fInner = (rField.w * 11) / 15

        ' Each rect from GetRect(width) is moved by setting l and t to the field's corner plus its
        ' inset. Both outlines start their own figure in the same clipPath.
        rOuter = GetRect(fOuter)

        Dim width As Double = fScale
        rOuter.l = rField.l + width
        rOuter.t = rField.t + width


        ' Draw Outer edge
        AddShieldOutlinePath(clip, rOuter)

        ' Draw InnerEdge
        rInner = GetRect(fInner)
        width = fScale * 2
        rInner.l = rField.l + width
        rInner.t = rField.t + width
        AddShieldOutlinePath(clip, rInner)

        Return clip.getPath

    End Function

    Private Function DrawBordureSelection() As PathGeometry
        ' Outer Outline 5.5mm from edge
        ' Inner Outline 5.5mm from edge
        Dim fInset, fInner As Double

        Dim clip As New clipPath
        Dim rInner, rField As myRect

        rField = GetRect(utils.RectTypes.Field)

        ' Draw Outer edge
        AddShieldOutlinePath(clip, rField)

        ' The inner outline is two thirds of the field width, inset a sixth on each side. With
        ' rect.w = 150 it is 100 wide at an inset of 25, and its sides and arcs shrink with it
        ' because AddShieldOutlinePath scales both from the width.
        fInner = (rField.w * 4) / 6
        rInner = GetRect(fInner)
        fInset = rField.w / 6
        rInner.l = rField.l + fInset
        rInner.t = rField.t + fInset

        AddShieldOutlinePath(clip, rInner)
        Return clip.getPath

    End Function

#End Region

    ''' <summary>
    ''' Splits the rect into eight triangles that meet at (w / 2, 0.85 × mid_h); with mid_h = 90 the
    ''' meeting point is 76.5 down. clipTop and clipBottom each take four alternate triangles. Each
    ''' is one figure that returns to the meeting point between triangles.
    ''' </summary>
    Private Sub DrawShieldGyronny(ByRef cnvsTarget As Canvas, v_rect As myRect, v_FieldColour1 As ChargeFill, v_FieldColour2 As ChargeFill)
        Const ccGyronDepth As Double = 0.85
        Dim dblBotDepth, dblTopDepth As Double
        Dim clipTop, clipBottom As clipPath

        Dim dblXPoint As Double = v_rect.w / 2

        dblTopDepth = v_rect.mid_h * ccGyronDepth
        dblBotDepth = v_rect.h - dblTopDepth

        clipTop = New clipPath
        ' With X = w / 2 and D the crossing depth, the triangles are (0,0)-(X,0)-centre,
        ' centre-(W,0)-(W,D), centre-(W,H)-(X,H) and centre-(0,H)-(0,D). The closing edge back to
        ' (0,0) completes the first one.
        clipTop.StartPoint(0, 0, True)
        clipTop.addLineTo(dblXPoint, 0)
        clipTop.addLineTo(dblXPoint, dblTopDepth)
        clipTop.addLineTo(v_rect.w, 0)
        clipTop.addLineTo(v_rect.w, dblTopDepth)
        clipTop.addLineTo(dblXPoint, dblTopDepth)
        clipTop.addLineTo(v_rect.w, v_rect.h)
        clipTop.addLineTo(dblXPoint, v_rect.h)
        clipTop.addLineTo(dblXPoint, dblTopDepth)
        clipTop.addLineTo(0, v_rect.h)
        clipTop.addLineTo(0, dblTopDepth)
        clipTop.addLineTo(dblXPoint, dblTopDepth)

        ' Fill 1 is tagged as DivisionOfField item 1, and fill 2 below as item 2.
        cnvsTarget.Children.Add(DivisionClippedArea(v_rect.t, v_rect.l, v_rect.w, v_rect.h, v_FieldColour1, clipTop.getPath, utils.ScreenAreaTypes.DivisionOfField, 1, 1, ChargeFill.FillTransform.None))

        clipBottom = New clipPath
        ' clipBottom takes the complementary four: (0,0)-(0,D)-centre, centre-(0,H)-(X,H),
        ' centre-(W,H)-(W,D) and centre-(W,0)-(X,0).
        clipBottom.StartPoint(0, 0, True)
        clipBottom.addLineTo(0, dblTopDepth)
        clipBottom.addLineTo(dblXPoint, dblTopDepth)
        clipBottom.addLineTo(0, v_rect.h)
        clipBottom.addLineTo(dblXPoint, v_rect.h)
        clipBottom.addLineTo(dblXPoint, dblTopDepth)
        clipBottom.addLineTo(v_rect.w, v_rect.h)
        clipBottom.addLineTo(v_rect.w, dblTopDepth)
        clipBottom.addLineTo(dblXPoint, dblTopDepth)
        clipBottom.addLineTo(v_rect.w, 0)
        clipBottom.addLineTo(dblXPoint, 0)
        clipBottom.addLineTo(dblXPoint, dblTopDepth)

        cnvsTarget.Children.Add(DivisionClippedArea(v_rect.t, v_rect.l, v_rect.w, v_rect.h, v_FieldColour2, clipBottom.getPath, utils.ScreenAreaTypes.DivisionOfField, 2, 1, ChargeFill.FillTransform.None))

    End Sub

#Region "Drawing Detail sub-ordinaries"

    ''' <summary>
    ''' Draws the detail layers of a sub-ordinary from resources named "SubOrdDetail", the type, "_"
    ''' and a counter starting at 1, stopping at the first missing number. A gap therefore ends the
    ''' run, and a type with no _1 draws nothing. Each layer keeps its resource Path's Fill and is
    ''' clipped to a copy of masterShape.
    ''' </summary>
    Private Sub DrawSubOrdDetail(masterShape As PathGeometry _
        , v_type As Charge.SubOrdinaries _
        , v_rectType As utils.RectTypes _
        , ByRef cnvsTarget As Canvas _
        , v_ScaleX As Double _
        , v_ScaleY As Double _
        , offset As TranslateTransform _
        , tgMain As TransformGroup _
        , tgXtra As TransformGroup _
        , v_scrnArea As utils.ScreenAreaTypes _
        , v_scrnAreaItem As Integer _
        , Optional v_fillnum As Integer = 1)
        Dim v_ScrnX As Double = v_ScaleX
        Dim v_ScrnY As Double = v_ScaleY
        Dim item As Integer
        Dim rRect As myRect = GetRect(v_rectType)
        Dim data As String
        Dim myPath As clipPath
        Dim path2 As Path
        Dim shapeClip As PathGeometry
        Dim masterpath As Path
        Dim myClip As PathGeometry
        Dim clipGroup As clipPath
        Dim screenItem As screenItem

        screenItem.areaType = v_scrnArea
        screenItem.itemNum = v_scrnAreaItem
        screenItem.fillNum = v_fillnum

        ' Thumbnails scale the detail by a fixed 0.1, while the clip below still uses the caller's
        ' v_ScaleX and v_ScaleY.
        If v_rectType = utils.RectTypes.Thumbs Then
            v_ScrnX = 0.1
            v_ScrnY = 0.1
        End If

        item = 1
        data = "SubOrdDetail" & v_type & "_" & item

        While Me.Resources.Contains(data)
            masterpath = Me.Resources(data)
            shapeClip = masterpath.Data
            myPath = CopyPath(shapeClip, v_rectType, v_ScrnX, v_ScrnY, 0, True, True)
            myClip = myPath.getPath()
            ' The detail geometry takes only the offset, while its clip takes a whole transform
            ' group: tgXtra on the field and tgMain otherwise.
            myClip.Transform = offset
            path2 = New System.Windows.Shapes.Path
            path2.Data = myClip
            path2.Fill = masterpath.Fill
            ' apply mainclip
            clipGroup = CopyPath(masterShape, v_rectType, v_ScaleX, v_ScaleY, 0, True, False)
            shapeClip = clipGroup.getPath()

            If v_rectType = utils.RectTypes.Field Then
                shapeClip.Transform = tgXtra
            Else
                shapeClip.Transform = tgMain
            End If
            path2.Clip = shapeClip

            ' With area selection on, every layer is tagged with the same area type, item and fill
            ' number for SelectScreenItem.
            If m_bEnableAreaSelection Then
                path2.Cursor = Cursors.Hand
                path2.Tag = screenItem
                AddHandler path2.MouseLeftButtonUp, AddressOf SelectScreenItem
            End If
            cnvsTarget.Children.Add(path2)

            item += 1
            data = "SubOrdDetail" & v_type & "_" & item

        End While

    End Sub
#End Region


End Class
