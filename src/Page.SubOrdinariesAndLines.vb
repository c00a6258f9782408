' Draws filled and outlined areas onto a WPF Canvas for the charges placed on a shield. DrawSubOrd
' reads a path shape from the control's resources and copies it through CopyPath once for each
' entry in a charge position group, using that entry's scale, rotation and position. It passes
' each copy to DivisionClippedArea and, on the Field rectangle, also adds black outlines.
' DrawTheOrle and DrawTheBordure build a band from nested shield outlines produced by
' AddShieldOutlinePath, and DrawThePale fills a centred vertical strip. DrawSquare walks a
' rectangle clockwise, calling DrawHorizontalLine or DrawVerticalLine once per side so each side
' can follow its own line type, with the offset functions shifting the corners so the sides meet.
' The line drawers append points to a shared clipPath in call order, so each side continues from
' where the previous one stopped.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports System.Windows.Controls


Partial Public Class Page
    Inherits System.Windows.Controls.UserControl

    ' This copies paths from the defined shapes and scales them, optionally offsetting them into the target rectangle
    Private Function CopyPath(ByVal p As PathGeometry, ByVal v_rectType As RectTypes, _
        ByVal v_ScaleX As Double, ByVal v_ScaleY As Double, Optional ByVal v_figIndex As Integer = 0, _
        Optional ByVal v_bIsClosed As Boolean = True, Optional ByVal AddOffset As Boolean = False) As clipPath
        ' Only figure v_figIndex is copied. Its start point and the end point of each LineSegment
        ' or ArcSegment become coordinate × scale + offset, and any other segment type adds
        ' nothing to the copy.
        Dim scaleX As Double
        Dim scaleY As Double
        Dim outPath As New clipPath()
        Dim r As myRect = GetRect(v_rectType)
        Dim offsetX As Double = 0
        Dim offsetY As Double = 0
        scaleX = v_ScaleX
        scaleY = v_ScaleY
        ' The offset is the target rectangle's left and top only when AddOffset is True. Otherwise
        ' coordinates stay relative to 0,0; DrawSubOrd calls without it and positions the copy
        ' through transforms instead.
        If AddOffset = True Then
            offsetX = r.l
            offsetY = r.t
        End If
        'If the figure is one of the 'thumb' figures, the scale is 1/10
        If v_rectType = RectTypes.Thumbs Then
            ' This overrides whatever scales the caller passed, so a charge position's ScaleX and
            ' ScaleY have no effect on Thumbs. For example, a start point of (200, 50) becomes
            ' (20, 5).
            scaleX = 0.1
            scaleY = 0.1
        End If
        ' v_bIsClosed is handed to the clipPath start; DrawSubOrd passes False for the extra
        ' figures it strokes.
        outPath.StartPoint(offsetX + p.Figures(v_figIndex).StartPoint.X * scaleX, offsetY + p.Figures(v_figIndex).StartPoint.Y * scaleY, _
            v_bIsClosed)
        For i As Integer = 0 To p.Figures(v_figIndex).Segments.Count - 1
            If TypeOf p.Figures(v_figIndex).Segments(i) Is LineSegment Then
                Dim seg As LineSegment = CType(p.Figures(v_figIndex).Segments(i), LineSegment)
                outPath.addLineTo(offsetX + seg.Point.X * scaleX, offsetY + seg.Point.Y * scaleY)
            ElseIf TypeOf p.Figures(v_figIndex).Segments(i) Is ArcSegment Then
                Dim seg As ArcSegment = CType(p.Figures(v_figIndex).Segments(i), ArcSegment)
                ' A single radius is passed on: the segment's Size.Width times scaleX.
                ' Size.Height, scaleY and the arc's rotation angle are not used.
                outPath.addArcTo(New Point(offsetX + seg.Point.X * scaleX, offsetY + seg.Point.Y * scaleY), _
                    seg.SweepDirection, seg.Size.Width * scaleX, seg.IsLargeArc)
            End If
        Next
        CopyPath = outPath
    End Function


    Private Sub DrawSubOrd(ByVal v_type As Charge.SubOrdinaries, ByRef cnvsTarget As Canvas, _
        ByVal v_rectType As RectTypes, ByVal v_chargeFill As ChargeFill, _
        ByVal v_iChargeIndex As Integer, ByVal v_iShieldPos As Integer)
        ' LocateChargePosItem yields an index into m_oaChargePosGroups or -1; on -1 nothing at all
        ' is drawn for this shield position.
        Dim iInChargeGroup As Integer = LocateChargePosItem(v_iShieldPos)
        If iInChargeGroup <> -1 Then
            ' The group is read from 1 to Count, so it is indexed from one, and one copy of the
            ' shape is drawn per entry.
            For i As Integer = 1 To m_oaChargePosGroups(iInChargeGroup).Count Step 1
                Dim chargePos As Point = m_oaChargePosGroups(iInChargeGroup)(i).GetPoint
                Dim chargePosInShield As Point
                Dim r As myRect = GetRect(v_rectType)
                Dim transGroupShape As TransformGroup
                Dim transGroupBitmap As TransformGroup
                Dim shapeTranslate As TranslateTransform
                Dim bitmapTranslate As TranslateTransform
                Dim thisShape As PathGeometry
                Dim newShape As clipPath
                Dim newPathGeometry As PathGeometry
                Dim chargeScaleX As Double
                Dim chargeScaleY As Double
                Dim rotateTrans As RotateTransform
                Dim bBmTransNeeded As Boolean
                ' ChargePosToShieldPos converts the entry's point using rectangle r; the result is
                ' applied below as a translation rather than baked into the path coordinates.
                chargePosInShield = ChargePosToShieldPos(chargePos, r)
                transGroupShape = New TransformGroup()
                rotateTrans = New RotateTransform()
                transGroupBitmap = New TransformGroup()
                bBmTransNeeded = False
                chargeScaleX = m_oaChargePosGroups(iInChargeGroup)(i).ScaleX
                chargeScaleY = m_oaChargePosGroups(iInChargeGroup)(i).ScaleY
                ' The rotation pivots on 0,0, the copied shape's own origin, and is only added
                ' when non-zero. The same RotateTransform instance goes into both transform
                ' groups.
                If m_oaChargePosGroups(iInChargeGroup)(i).Rotation <> 0 Then
                    rotateTrans.CenterX = 0
                    rotateTrans.CenterY = 0
                    rotateTrans.Angle = m_oaChargePosGroups(iInChargeGroup)(i).Rotation
                    bBmTransNeeded = True
                End If
                'If the chg position group specifies a rotation, apply this before 
                'applying the translation to move the shape to it's correct position
                If bBmTransNeeded = True Then transGroupShape.Children.Add(rotateTrans)
                ' The shape group moves the copy to the charge position only; the fill drawn with
                ' it gets the rectangle's placement separately from DivisionClippedArea.
                shapeTranslate = New TranslateTransform
                shapeTranslate.X = chargePosInShield.X
                shapeTranslate.Y = chargePosInShield.Y
                transGroupShape.Children.Add(shapeTranslate)
                If bBmTransNeeded = True Then transGroupBitmap.Children.Add(rotateTrans)
                bitmapTranslate = New TranslateTransform
                ' The bitmap group adds m_dblShieldLeft and m_dblShieldTop to the same position.
                ' It is used for the outline paths added straight to the canvas, which receive no
                ' other positioning.
                bitmapTranslate.X = chargePosInShield.X + m_dblShieldLeft
                bitmapTranslate.Y = chargePosInShield.Y + m_dblShieldTop
                transGroupBitmap.Children.Add(bitmapTranslate)
                thisShape = CType(Resources("SubOrd" & v_type), PathGeometry)
                ' Called without offset, so the geometry sits at the origin until a transform
                ' places it.
                newShape = CopyPath(thisShape, v_rectType, chargeScaleX, chargeScaleY)
                newPathGeometry = newShape.getPath
                ' Setting this geometry's Transform to the shape group is why each outline below
                ' makes its own copy with CopyPath: one geometry holds a single Transform, and the
                ' outlines need the bitmap group instead.
                newPathGeometry.Transform = transGroupShape
                ' The rectangle is passed in top, left, width, height order, with the charge index
                ' and ScreenAreaTypes.Charge identifying the area.
                cnvsTarget.Children.Add(DivisionClippedArea(r.t, r.l, r.w, r.h, v_chargeFill, newPathGeometry, _
                    ScreenAreaTypes.Charge, v_iChargeIndex, 1, ChargeFill.FillTransform.None))
                ' DrawSubOrdDetail receives the original resource shape, not the copy, together
                ' with the scales and all three transforms.
                DrawSubOrdDetail(thisShape, v_type, v_rectType, cnvsTarget, chargeScaleX, chargeScaleY, _
                    shapeTranslate, transGroupShape, transGroupBitmap, ScreenAreaTypes.Charge, v_iChargeIndex, 1)
                ' Black outlines of thickness 1 are drawn only when the target is the Field
                ' rectangle; other rectangle types such as Thumbs get the fill alone.
                If v_rectType = RectTypes.Field Then
                    Dim sp As Shapes.Path = New Shapes.Path
                    Dim spcp As clipPath
                    sp.Stroke = New SolidColorBrush(Color.FromArgb(255, 0, 0, 0))
                    spcp = CopyPath(thisShape, v_rectType, chargeScaleX, chargeScaleY)
                    sp.Data = spcp.getPath
                    sp.Data.Transform = transGroupBitmap
                    sp.StrokeThickness = 1
                    cnvsTarget.Children.Add(sp)
                    ' Figure 0 was outlined as a closed path. Each further figure, from index 1 to
                    ' Count - 1, is copied open and stroked as its own Path, so a shape with one
                    ' figure skips this loop.
                    If thisShape.Figures.Count > 1 Then
                        For j As Integer = 1 To thisShape.Figures.Count - 1
                            Dim path As Shapes.Path = New Shapes.Path
                            Dim pcp As clipPath
                            path.Stroke = New SolidColorBrush(Color.FromArgb(255, 0, 0, 0))
                            pcp = CopyPath(thisShape, v_rectType, chargeScaleX, chargeScaleY, j, False)
                            path.Data = pcp.getPath
                            path.Data.Transform = transGroupBitmap
                            path.StrokeThickness = 1
                            cnvsTarget.Children.Add(path)
                        Next
                    End If
                End If
            Next
        End If
    End Sub


    Private Sub DrawTheOrle(ByRef cnvsTarget As Canvas, _
        ByVal v_rectType As RectTypes, ByVal v_chargeFill As ChargeFill, ByVal v_iChargeIndex As Integer)
        ' The orle band is w/15 wide and set w/15 in from the edge. For example, with m.w = 150
        ' the outer outline is 130 wide at (10,10) and the inner one 110 wide at (20,20). Both
        ' offsets come from the width alone and are used for left and top alike.
        Dim m As myRect = GetRect(v_rectType)
        Dim outerdimension As Double = m.w / 15
        Dim outerR As Double = m.w * 13 / 15
        Dim left As Double = outerdimension
        Dim innerdimension As Double = m.w * 11 / 15
        Dim innerLeft As Double = outerdimension * 2
        ' These rects come from the Double overload of GetRect; their l and t are overwritten
        ' below before AddShieldOutlinePath uses them.
        Dim outerR2 As myRect = GetRect(outerR)
        Dim innerR2 As myRect = GetRect(innerdimension)
        Dim shp As New clipPath
        ' Path coordinates are relative to 0,0 rather than m.l and m.t; DivisionClippedArea
        ' receives m's position as separate arguments.
        shp.StartPoint(left, left, True)
        outerR2.l = left
        outerR2.t = left
        AddShieldOutlinePath(shp, outerR2, False, False)
        ' After the outer outline the path returns to its corner and steps diagonally in to the
        ' inner corner. It then traces the inner outline with its last flag True and steps back
        ' out along the same diagonal, so both outlines lie in one figure.
        shp.addLineTo(left, left)
        shp.addLineTo(innerLeft, innerLeft)
        innerR2.l = innerLeft
        innerR2.t = innerLeft
        AddShieldOutlinePath(shp, innerR2, False, True)
        shp.addLineTo(innerLeft, innerLeft)
        shp.addLineTo(left, left)
        cnvsTarget.Children.Add(DivisionClippedArea(m.t, m.l, m.w, m.h, v_chargeFill, shp.getPath, ScreenAreaTypes.Charge, v_iChargeIndex, 1, ChargeFill.FillTransform.None))
    End Sub


    Private Sub DrawTheBordure(ByRef cnvsTarget As Canvas, _
        ByVal v_rectType As RectTypes, ByVal v_chargeFill As ChargeFill, ByVal v_iChargeIndex As Integer)
        Dim m As myRect = GetRect(v_rectType)
        ' The bordure is m.w/6 wide. For example, with m.w = 120 the inner outline is 80 wide at
        ' (20,20), leaving 20 on the right as well, since 20 + 80 + 20 = 120.
        Dim left As Double = m.w / 6
        Dim outerR As Double = m.w * 4 / 6
        Dim outerR2 As myRect = GetRect(outerR)
        Dim shp As New clipPath
        ' The figure starts at corner 0,0, traces the inner outline and comes back to 0,0 along
        ' the same diagonal. It then runs round the full w × h rectangle, with the closing edge
        ' joining (0, m.h) to the start.
        shp.StartPoint(0, 0, True)
        outerR2.l = left
        outerR2.t = left
        AddShieldOutlinePath(shp, outerR2, False, False)
        shp.addLineTo(left, left)
        shp.addLineTo(0, 0)
        shp.addLineTo(m.w, 0)
        shp.addLineTo(m.w, m.h)
        shp.addLineTo(0, m.h)
        cnvsTarget.Children.Add(DivisionClippedArea(m.t, m.l, m.w, m.h, v_chargeFill, shp.getPath, ScreenAreaTypes.Charge, v_iChargeIndex, 1, ChargeFill.FillTransform.None))
    End Sub
    Private Sub DrawThePale(ByRef cnvsTarget As Canvas, _
    ByVal v_rectType As RectTypes, ByVal v_chargeFill As ChargeFill, ByVal v_iChargeIndex As Integer)
        Dim m As myRect = GetRect(v_rectType)
        ' The pale is one third of the width and centred. For example, with m.l = 0 and m.w = 90
        ' it runs from x = 30 to x = 60 at full height. Unlike the orle and bordure it uses m.l
        ' directly and is a plain DivisionRectangle, not a clipped path.
        Dim w As Double = m.w / 3
        Dim l As Double = m.l + m.w / 2 - w / 2
        cnvsTarget.Children.Add(DivisionRectangle(m.t, l, w, m.h, v_chargeFill, ScreenAreaTypes.Charge, v_iChargeIndex, 1, ChargeFill.FillTransform.None))
    End Sub

    Private Function DrawSquare(ByVal v_r As myRect, ByVal v_lt As myRectLinetypes) As clipPath
        Dim shp As New clipPath
        Dim a As New Point
        Dim b As New Point
        Dim startpoint As New Point
        Try
            ' The top-left corner is shifted sideways by the left side's start offset and
            ' vertically by the top side's. For example, an embattled left side with
            ' m_dblEmbattledIndent 15 moves it 7.5 to the right.
            a.X = StartOfVerticalLineOffsets(v_lt.l) + v_r.l
            a.Y = StartOfHorizontalLineOffsets(v_lt.t) + v_r.t
            ' startpoint is kept so the left side, drawn last, can finish exactly where the top
            ' began.
            startpoint = a
            shp.StartPoint(startpoint)
            b.X = StartOfVerticalLineOffsets(v_lt.r) + (v_r.l + v_r.w)
            b.Y = EndOfHorizontalLineOffsets(v_lt.t) + v_r.t
            ' The top runs left to right and the right side top to bottom; the bottom and left are
            ' drawn reversed. Each side therefore starts where the last ended and the path goes
            ' once clockwise around the rectangle.
            DrawHorizontalLine(shp, a, b, v_lt.t, False)
            ' The end of the top side becomes the start of the right side; b is then moved to the
            ' bottom-right corner.
            a = b
            b.Y = EndOfHorizontalLineOffsets(v_lt.b) + v_r.t + v_r.h
            b.X = EndOfVerticalLineOffsets(v_lt.r) + v_r.l + v_r.w
            DrawVerticalLine(shp, a, b, v_lt.r, False)
            ' a is moved to the bottom-left corner while b still holds the bottom-right, so the
            ' reversed call draws from b back to a.
            a.Y = StartOfHorizontalLineOffsets(v_lt.b) + v_r.t + v_r.h
            a.X = EndOfVerticalLineOffsets(v_lt.l) + v_r.l
            DrawHorizontalLine(shp, a, b, v_lt.b, True)
            ' The left side spans startpoint to the bottom-left corner but, being reversed, is
            ' drawn upward and ends at startpoint.
            b = a
            a = startpoint
            DrawVerticalLine(shp, a, b, v_lt.l, True)
        Catch ex As Exception
            ' Any exception stops drawing partway; the message goes to errortext and the partly
            ' built path is still returned.
            errortext.Text = ex.Message & " in DrawSquare()"
        End Try
        Return shp
    End Function

    ''' <summary>
    ''' DrawHorizontalLine()- Draws a typical horizontal line from 
    ''' point A to point B using the linetype provided
    ''' </summary>
    ''' <param name="r_clipPath">clipPath object used for drawing the line</param>
    ''' <param name="v_startpoint">Where the line should start</param>
    ''' <param name="v_endpoint">Where the line should end</param>
    ''' <param name="v_linetype">The type of line to draw</param>
    ''' <param name="v_bReverse">Set to 'True' to draw the reverse 
    ''' of the default line</param>
    ''' <remarks>The points A and B are the part of the rectangle which will be drawn upon.
    ''' Thus, the linetype for a non reversed line is drawn from left to right; the 
    ''' normal direction which would be expected. A reversed line is drawn starting from 
    ''' the end point and returning back to the starting point. The direction here is 
    ''' from right to left.</remarks>
    Private Sub DrawHorizontalLine(ByRef r_clipPath As clipPath, ByVal v_startpoint As Point, _
        ByVal v_endpoint As Point, ByVal v_linetype As Shield.LineTypes, _
        ByVal v_bReverse As Boolean)
        Dim dAngledHalfWidth As Double
        Dim dBevilledHalfWidth As Double
        Dim dLobeLineWidth As Double
        Dim numberOfLobes As Integer
        Dim dLobeWidth As Double
        Dim lastLobeX As Double
        Dim iLobe As Integer
        Dim dBulgeLineWidth As Double
        Dim numberOfBulges As Integer
        Dim dBulgeWidth As Double
        Dim sw As System.Windows.Media.SweepDirection
        Dim lastBulgeX As Double
        Dim iBulge As Integer
        Dim dToothDepth As Double
        Dim dToothLineWidth As Double
        Dim numberOfTeeth As Integer
        Dim dToothWidth As Double
        Dim lastX As Double
        Dim iTooth As Integer
        Dim dIndentLineWidth As Double
        Dim numberOfIndents As Integer
        Dim dIndentWidth As Double
        Dim lastIX As Double
        Dim iIndent As Integer
        Dim dBattleLineWidth As Double
        Dim numberOfBattlements As Integer
        Dim dBattleWidth As Double
        Dim lastBattleX As Double
        Dim iBattle As Integer

        ' Each case adds points from the path's current position, so it expects the path to
        ' already stand at v_startpoint, or at v_endpoint when reversed.
        Select Case v_linetype
            Case Shield.LineTypes.None
                ' A reversed plain line runs back to the start point instead of on to the end.
                If v_bReverse = True Then
                    r_clipPath.addLineTo(v_startpoint)
                Else
                    r_clipPath.addLineTo(v_endpoint)
                End If
            Case Shield.LineTypes.Angled
                ' For example, with start (0,0), end (100,0) and m_dblAngledIndent 10, the
                ' non-reversed line gives (50,0), (50,-10), then a line to (100,0). The reversed
                ' line gives (50,0), (50,10), then (0,0), stepping down where the normal one steps
                ' up.
                dAngledHalfWidth = (v_endpoint.X - v_startpoint.X) / 2
                If v_bReverse = True Then
                    r_clipPath.addLineTo(v_endpoint.X - dAngledHalfWidth, v_endpoint.Y)
                    r_clipPath.addLineTo(v_endpoint.X - dAngledHalfWidth, v_endpoint.Y + m_dblAngledIndent)
                    r_clipPath.addLineTo(v_startpoint)
                Else
                    r_clipPath.addLineTo(v_startpoint.X + dAngledHalfWidth, v_startpoint.Y)
                    r_clipPath.addLineTo(v_startpoint.X + dAngledHalfWidth, v_startpoint.Y - m_dblAngledIndent)
                    r_clipPath.addLineTo(v_endpoint)
                End If
            Case Shield.LineTypes.Bevilled
                ' With the same numbers, the non-reversed points are (60,0), (40,-10), then the
                ' end, so the step leans back across the midpoint. The reversed points are (40,0),
                ' (60,10), then the start.
                dBevilledHalfWidth = (v_endpoint.X - v_startpoint.X) / 2
                If v_bReverse = True Then
                    r_clipPath.addLineTo(v_endpoint.X - dBevilledHalfWidth - m_dblAngledIndent, v_endpoint.Y)
                    r_clipPath.addLineTo(v_endpoint.X - dBevilledHalfWidth + m_dblAngledIndent, v_endpoint.Y + m_dblAngledIndent)
                    r_clipPath.addLineTo(v_startpoint)
                Else
                    r_clipPath.addLineTo(v_startpoint.X + dBevilledHalfWidth + m_dblAngledIndent, v_startpoint.Y)
                    r_clipPath.addLineTo(v_startpoint.X + dBevilledHalfWidth - m_dblAngledIndent, v_startpoint.Y - m_dblAngledIndent)
                    r_clipPath.addLineTo(v_endpoint)
                End If
            Case Shield.LineTypes.Dovetailed
                dLobeLineWidth = CDbl((v_endpoint.X - v_startpoint.X))
                ' Repeat count is the length in whole indents, rounded down to an even number. For
                ' example, a length of 110 with an indent of 15 gives 7, then 6 widths of 18.33
                ' each, drawn as 3 lobes of two widths. Below two indents the count is 0 and the
                ' loop adds nothing.
                numberOfLobes = Math.Floor(dLobeLineWidth / m_dblEmbattledIndent)
                If numberOfLobes Mod 2 = 1 Then
                    numberOfLobes = numberOfLobes - 1
                End If
                dLobeWidth = CDbl(dLobeLineWidth / numberOfLobes)
                ' Both directions place the raised segments at v_startpoint.Y -
                ' m_dblEmbattledIndent, above the line.
                If v_bReverse = True Then
                    'Draw an embattled line right to left starting at the 
                    'end point, and ending at the starting point.
                    lastLobeX = v_endpoint.X
                    ' This mirrors the forward loop from v_endpoint.X, moving 2 × dLobeWidth to
                    ' the left per lobe.
                    For iLobe = 1 To CInt(numberOfLobes / 2) Step 1
                        If iLobe > 1 Then
                            r_clipPath.addLineTo(lastLobeX + dLobeWidth / 4, v_startpoint.Y)
                        End If
                        r_clipPath.addLineTo(lastLobeX - dLobeWidth - dLobeWidth / 4, v_startpoint.Y)
                        r_clipPath.addLineTo(lastLobeX - dLobeWidth + dLobeWidth / 4, v_startpoint.Y - m_dblEmbattledIndent)
                        r_clipPath.addLineTo(lastLobeX - dLobeWidth * 2 - dLobeWidth / 4, v_startpoint.Y - m_dblEmbattledIndent)
                        lastLobeX = lastLobeX - (dLobeWidth * 2)
                    Next
                Else
                    'Draw an embattled line from the starting point using the 
                    'overHang style
                    lastLobeX = v_startpoint.X
                    ' For a lobe width d starting at x, the points are (x+1.25d, y), (x+0.75d,
                    ' y-indent) and (x+2.25d, y-indent). The next lobe first returns to (x+1.75d,
                    ' y), so raised and low parts overlap by d/4 and flare. The last point lies
                    ' d/4 past the end point, at the raised height.
                    For iLobe = 1 To CInt(numberOfLobes / 2) Step 1
                        If iLobe > 1 Then
                            r_clipPath.addLineTo(lastLobeX - dLobeWidth / 4, v_startpoint.Y)
                        End If
                        r_clipPath.addLineTo(lastLobeX + dLobeWidth + dLobeWidth / 4, v_startpoint.Y)
                        r_clipPath.addLineTo(lastLobeX + dLobeWidth - dLobeWidth / 4, v_startpoint.Y - m_dblEmbattledIndent)
                        r_clipPath.addLineTo(lastLobeX + dLobeWidth * 2 + dLobeWidth / 4, v_startpoint.Y - m_dblEmbattledIndent)
                        lastLobeX = lastLobeX + (dLobeWidth * 2)
                    Next
                End If
            Case Shield.LineTypes.Engrailed, _
                    Shield.LineTypes.Invected
                dBulgeLineWidth = (v_endpoint.X - v_startpoint.X)
                numberOfBulges = Math.Floor(CDbl(dBulgeLineWidth / m_dblEmbattledIndent))
                If numberOfBulges Mod 2 = 1 Then
                    numberOfBulges = numberOfBulges - 1
                End If
                dBulgeWidth = CDbl(dBulgeLineWidth / numberOfBulges)

                If v_bReverse = True Then
                    ' produce a line which goes in the opposite direction to default
                    If v_linetype = Shield.LineTypes.Invected Then
                        ' Invected sweeps clockwise and engrailed counter-clockwise; with the same
                        ' end points and radius, the two sets of arcs bulge to opposite sides of
                        ' the line.
                        sw = SweepDirection.Clockwise
                    Else
                        sw = SweepDirection.Counterclockwise
                    End If

                    lastBulgeX = v_endpoint.X
                    ' For example, a length of 120 with m_dblEmbattledIndent 15 gives 8 widths of
                    ' 15. These are drawn as 4 half-circle arcs of radius 15, each ending 30
                    ' further left, the last at v_startpoint.X.
                    For iBulge = 1 To CInt(numberOfBulges / 2)
                        r_clipPath.addArcTo(New Point(lastBulgeX - dBulgeWidth * 2, v_startpoint.Y), _
                                sw, dBulgeWidth)
                        lastBulgeX -= dBulgeWidth * 2
                    Next
                Else
                End If
            Case Shield.LineTypes.Ragully
                ' Raguly uses a fixed depth of 20 instead of m_dblEmbattledIndent, both to count
                ' the teeth and as their height.
                dToothDepth = 20
                dToothLineWidth = v_endpoint.X - v_startpoint.X
                numberOfTeeth = Math.Floor(dToothLineWidth / dToothDepth)
                If numberOfTeeth Mod 2 = 1 Then
                    numberOfTeeth = numberOfTeeth - 1
                End If
                dToothWidth = dToothLineWidth / numberOfTeeth
                If v_bReverse = True Then
                    ' For example, from x = 100 back to x = 0 there are 5 depths, rounded down to
                    ' 4 teeth of 25. The points are (75,y); one loop pass giving (50,y),
                    ' (75,y-20), (50,y-20), (25,y); then (0,y). The loop runs count/2 - 1 times
                    ' because the first and last flat runs are drawn outside it.
                    lastX = v_endpoint.X
                    r_clipPath.addLineTo(lastX - dToothWidth, v_startpoint.Y)
                    lastX -= dToothWidth
                    For iTooth = 1 To CInt(numberOfTeeth / 2) - 1 Step 1
                        r_clipPath.addLineTo(lastX - dToothWidth, v_startpoint.Y)
                        r_clipPath.addLineTo(lastX, v_startpoint.Y - dToothDepth)
                        r_clipPath.addLineTo(lastX - dToothWidth, v_startpoint.Y - dToothDepth)
                        r_clipPath.addLineTo(lastX - dToothWidth * 2, v_startpoint.Y)
                        lastX -= dToothWidth * 2
                    Next
                    r_clipPath.addLineTo(v_startpoint.X, v_startpoint.Y)
                Else
                End If
            Case Shield.LineTypes.Indented
                dIndentLineWidth = v_endpoint.X - v_startpoint.X
                numberOfIndents = Math.Floor(dIndentLineWidth / m_dblEmbattledIndent)
                If numberOfIndents Mod 2 = 1 Then
                    numberOfIndents = numberOfIndents - 1
                End If
                dIndentWidth = dIndentLineWidth / numberOfIndents
                If v_bReverse = True Then
                    lastIX = v_endpoint.X
                    For iIndent = 1 To CInt(numberOfIndents / 2) Step 1
                        ' For example, from x = 60 back to 0 with indent 15, 4 indents of 15 give
                        ' (45, y-30), (30, y), (15, y-30), (0, y): a zigzag whose points rise
                        ' twice m_dblEmbattledIndent.
                        r_clipPath.addLineTo(lastIX - dIndentWidth, v_startpoint.Y - m_dblEmbattledIndent * 2)
                        r_clipPath.addLineTo(lastIX - dIndentWidth * 2, v_startpoint.Y)
                        lastIX -= dIndentWidth * 2
                    Next
                Else
                End If
            Case Shield.LineTypes.Embattled
                dBattleLineWidth = v_endpoint.X - v_startpoint.X
                numberOfBattlements = Math.Floor(dBattleLineWidth / m_dblEmbattledIndent)
                If numberOfBattlements Mod 2 = 1 Then
                    numberOfBattlements = numberOfBattlements - 1
                End If
                dBattleWidth = dBattleLineWidth / numberOfBattlements
                If v_bReverse = True Then
                    'Draw an embattled line right to left starting at the end point
                    lastBattleX = v_endpoint.X
                    For iBattle = 1 To CInt(numberOfBattlements / 2) Step 1
                        If iBattle > 1 Then
                            ' From the second battlement on, the pen drops back to the base line
                            ' before the next low run.
                            r_clipPath.addLineTo(lastBattleX, v_startpoint.Y)
                        End If
                        r_clipPath.addLineTo(lastBattleX - dBattleWidth, v_startpoint.Y)
                        r_clipPath.addLineTo(lastBattleX - dBattleWidth, v_startpoint.Y - m_dblEmbattledIndent)
                        r_clipPath.addLineTo(lastBattleX - dBattleWidth * 2, v_startpoint.Y - m_dblEmbattledIndent)
                        lastBattleX -= dBattleWidth * 2
                    Next
                Else
                    'Draw an embattled line from the starting point using the 
                    'normal style
                    lastBattleX = v_startpoint.X
                    For iBattle = 1 To CInt(numberOfBattlements / 2) Step 1
                        If iBattle > 1 Then
                            r_clipPath.addLineTo(lastBattleX, v_startpoint.Y)
                        End If
                        ' For example, from 0 to 60 with indent 15 the points are (15,y),
                        ' (15,y-15), (30,y-15), (30,y), (45,y), (45,y-15), (60,y-15), so the line
                        ' ends at the raised level.
                        r_clipPath.addLineTo(lastBattleX + dBattleWidth, v_startpoint.Y)
                        r_clipPath.addLineTo(lastBattleX + dBattleWidth, v_startpoint.Y - m_dblEmbattledIndent)
                        r_clipPath.addLineTo(lastBattleX + dBattleWidth * 2, v_startpoint.Y - m_dblEmbattledIndent)
                        lastBattleX += dBattleWidth * 2
                    Next
                End If
        End Select

    End Sub


    ''' <summary>
    ''' DrawVerticalLine()- Draws a typical vertical line from 
    ''' point A to point B using the linetype provided
    ''' </summary>
    ''' <param name="r_clipPath">clipPath object used for drawing the line</param>
    ''' <param name="v_startpoint">Where the line should start</param>
    ''' <param name="v_endpoint">Where the line should end</param>
    ''' <param name="v_linetype">The type of line to draw</param>
    ''' <param name="v_bReverse">Set to 'True' to draw the reverse 
    ''' of the default line</param>
    ''' <remarks>The points A and B are the part of the rectangle which will be drawn.
    ''' Thus, the linetype for a non reversed line is drawn from top to bottom; the 
    ''' normal direction which would be expected.</remarks>
    Private Sub DrawVerticalLine(ByRef r_clipPath As clipPath, ByVal v_startpoint As Point, _
        ByVal v_endpoint As Point, ByVal v_linetype As Shield.LineTypes, _
        ByVal v_bReverse As Boolean)
        Dim dAngledHalfHeight As Double
        Dim dBevilledHalfHeight As Double
        Dim dIndentLineHeight As Double
        Dim numberOfIndents As Integer
        Dim dIndentHeight As Double
        Dim lastIY As Double
        Dim iIndent As Integer
        Dim dDovetailLineHeight As Double
        Dim numberOfDovetails As Integer
        Dim dDovetailHeight As Double
        Dim lastDovetailY As Double
        Dim dOverhang As Double
        Dim iDovetail As Integer
        Dim dBattleLineHeight As Double
        Dim numberOfBattlements As Integer
        Dim dBattleHeight As Double
        Dim lastBattleY As Double
        Dim iBattle As Integer
        Dim dToothLineHeight As Double
        Dim dToothDepth As Double
        Dim numberOfTeeth As Integer
        Dim dToothHeight As Double
        Dim lastToothY As Double
        Dim iTooth As Integer
        Dim dBulgeLineHeight As Double
        Dim numberOfBulges As Integer
        Dim dBulgeHeight As Double
        Dim sweep As System.Windows.Media.SweepDirection
        Dim lastBulgeY As Double
        Dim iBulge As Integer
        ' A local copy of m_dblEmbattledIndent, so its sign can flip for a reversed side without
        ' changing the shared field.
        Dim dIndent As Double = m_dblEmbattledIndent

        ' A reversed indented, dovetailed, embattled or raguly side runs from v_endpoint back up to
        ' v_startpoint: the two are swapped and the depth negated, so its steps run upward and
        ' stand out to the left, as the reversed angled step does.
        If v_bReverse = True And (v_linetype = Shield.LineTypes.Indented Or v_linetype = Shield.LineTypes.Dovetailed _
                Or v_linetype = Shield.LineTypes.Embattled Or v_linetype = Shield.LineTypes.Ragully) Then
            Dim p As Point = v_startpoint
            v_startpoint = v_endpoint
            v_endpoint = p
            dIndent = -dIndent
        End If

        Select Case v_linetype
            Case Shield.LineTypes.None
                ' None is not in the swap list, so the reversed case goes to the unswapped
                ' v_startpoint.
                If v_bReverse = True Then
                    r_clipPath.addLineTo(v_startpoint)
                Else
                    r_clipPath.addLineTo(v_endpoint)
                End If
            Case Shield.LineTypes.Angled
                ' For example, with start (0,0), end (0,100) and m_dblAngledIndent 10, the
                ' non-reversed line gives (0,50), (10,50), then the end. The reversed line gives
                ' (0,50), (-10,50), then (0,0), notching left instead of right.
                dAngledHalfHeight = (v_endpoint.Y - v_startpoint.Y) / 2
                If v_bReverse = True Then
                    r_clipPath.addLineTo(v_endpoint.X, v_startpoint.Y + dAngledHalfHeight)
                    r_clipPath.addLineTo(v_endpoint.X - m_dblAngledIndent, v_startpoint.Y + dAngledHalfHeight)
                    r_clipPath.addLineTo(v_startpoint)
                Else
                    r_clipPath.addLineTo(v_startpoint.X, v_startpoint.Y + dAngledHalfHeight)
                    r_clipPath.addLineTo(v_startpoint.X + m_dblAngledIndent, v_startpoint.Y + dAngledHalfHeight)
                    r_clipPath.addLineTo(v_endpoint)
                End If
            Case Shield.LineTypes.Bevilled
                ' With the same numbers, the non-reversed points are (0,60), (10,40), then the
                ' end; the reversed points are (0,40), (-10,60), then the start.
                dBevilledHalfHeight = (v_endpoint.Y - v_startpoint.Y) / 2
                If v_bReverse = True Then
                    r_clipPath.addLineTo(v_endpoint.X, v_startpoint.Y + dBevilledHalfHeight - m_dblAngledIndent)
                    r_clipPath.addLineTo(v_endpoint.X - m_dblAngledIndent, v_startpoint.Y + dBevilledHalfHeight + m_dblAngledIndent)
                    r_clipPath.addLineTo(v_startpoint)
                Else
                    r_clipPath.addLineTo(v_startpoint.X, v_startpoint.Y + dBevilledHalfHeight + m_dblAngledIndent)
                    r_clipPath.addLineTo(v_startpoint.X + m_dblAngledIndent, v_startpoint.Y + dBevilledHalfHeight - m_dblAngledIndent)
                    r_clipPath.addLineTo(v_endpoint)
                End If
            Case Shield.LineTypes.Indented
                dIndentLineHeight = v_endpoint.Y - v_startpoint.Y
                ' On a reversed side both the height and dIndent are negative, so the count stays
                ' positive. For example, a side from y = 0 to 60 with indent 15 becomes start y
                ' 60, height -60, 4 indents of -15, giving (x-30,45), (x,30), (x-30,15), (x,0).
                numberOfIndents = Math.Floor(CDbl(dIndentLineHeight / dIndent))
                If numberOfIndents Mod 2 = 1 Then
                    numberOfIndents = numberOfIndents - 1
                End If
                dIndentHeight = dIndentLineHeight / numberOfIndents
                lastIY = v_startpoint.Y
                For iIndent = 1 To CInt(numberOfIndents / 2) Step 1
                    ' Points go right (+X) by 2 × m_dblEmbattledIndent, left on a reversed side. The
                    ' dovetailed and embattled cases below step the other way.
                    r_clipPath.addLineTo(v_startpoint.X + dIndent * 2, lastIY + dIndentHeight)
                    r_clipPath.addLineTo(v_startpoint.X, lastIY + dIndentHeight * 2)
                    lastIY = lastIY + (dIndentHeight * 2)
                Next
            Case Shield.LineTypes.Dovetailed
                dDovetailLineHeight = v_endpoint.Y - v_startpoint.Y
                numberOfDovetails = Math.Floor(CDbl(dDovetailLineHeight / dIndent))
                If numberOfDovetails Mod 2 = 1 Then
                    numberOfDovetails = numberOfDovetails - 1
                End If
                dDovetailHeight = dDovetailLineHeight / numberOfDovetails
                'Draw an embattled line moving down using the overHang style
                lastDovetailY = v_startpoint.Y
                ' The overhang is a quarter of one dovetail. For example, a height of 60 with
                ' indent 15 gives 4 of 15 and an overhang of 3.75, with points (x,18.75),
                ' (x-15,11.25), (x-15,33.75), (x,26.25), (x,48.75), (x-15,41.25), (x-15,63.75).
                ' The last point lies one overhang past the end.
                dOverhang = dDovetailHeight / 4
                For iDovetail = 1 To CInt(numberOfDovetails / 2) Step 1
                    If iDovetail > 1 Then
                        r_clipPath.addLineTo(v_startpoint.X, lastDovetailY - dOverhang)
                    End If
                    r_clipPath.addLineTo(v_startpoint.X, lastDovetailY + dDovetailHeight + dOverhang)
                    r_clipPath.addLineTo(v_startpoint.X - dIndent, lastDovetailY + dDovetailHeight - dOverhang)
                    r_clipPath.addLineTo(v_startpoint.X - dIndent, lastDovetailY + dDovetailHeight * 2 + dOverhang)
                    lastDovetailY = lastDovetailY + (dDovetailHeight * 2)
                Next
            Case Shield.LineTypes.Embattled
                dBattleLineHeight = v_endpoint.Y - v_startpoint.Y
                numberOfBattlements = Math.Floor(CDbl(dBattleLineHeight / dIndent))
                If numberOfBattlements Mod 2 = 1 Then
                    numberOfBattlements = numberOfBattlements - 1
                End If
                dBattleHeight = CDbl(dBattleLineHeight / numberOfBattlements)
                'Draw an embattled line from the starting point using the 
                'normal style
                lastBattleY = v_startpoint.Y
                ' For example, a height of 60 with indent 15 gives (x,15), (x-15,15), (x-15,30),
                ' (x,30), (x,45), (x-15,45), (x-15,60), ending at the stepped-out level.
                For iBattle = 1 To CInt(numberOfBattlements / 2) Step 1
                    If iBattle > 1 Then
                        r_clipPath.addLineTo(v_startpoint.X, lastBattleY)
                    End If
                    r_clipPath.addLineTo(v_startpoint.X, lastBattleY + dBattleHeight)
                    r_clipPath.addLineTo(v_startpoint.X - dIndent, lastBattleY + dBattleHeight)
                    r_clipPath.addLineTo(v_startpoint.X - dIndent, lastBattleY + dBattleHeight * 2)
                    lastBattleY = lastBattleY + (dBattleHeight * 2)
                Next iBattle
            Case Shield.LineTypes.Ragully
                dToothLineHeight = v_endpoint.Y - v_startpoint.Y
                ' Math.Sign carries the reversal into the fixed depth of 20, so both the tooth
                ' count and the side the teeth stand on flip with it.
                dToothDepth = 20 * Math.Sign(dIndent)
                numberOfTeeth = Math.Floor(CDbl(dToothLineHeight / dToothDepth))
                If numberOfTeeth Mod 2 = 1 Then
                    numberOfTeeth = numberOfTeeth - 1
                End If
                dToothHeight = CDbl(dToothLineHeight / numberOfTeeth)
                'draw the pts from the top down, or from the bottom up when reversed
                lastToothY = v_startpoint.Y
                For iTooth = 1 To CInt(numberOfTeeth / 2) Step 1
                    If iTooth > 1 Then
                        r_clipPath.addLineTo(v_startpoint.X, lastToothY)
                    End If
                    ' Raguly teeth stand 20 units to the right, to the left on a reversed side.
                    r_clipPath.addLineTo(v_startpoint.X + dToothDepth, lastToothY + dToothHeight)
                    ' For example, a height of 100 gives 4 teeth of 25: (x+20,25), (x+20,50),
                    ' (x,25), (x,50), (x+20,75), (x+20,100), (x,75), followed by the end point.
                    r_clipPath.addLineTo(v_startpoint.X + dToothDepth, lastToothY + dToothHeight * 2)
                    r_clipPath.addLineTo(v_startpoint.X, lastToothY + dToothHeight)
                    lastToothY = lastToothY + (dToothHeight * 2)
                Next
                r_clipPath.addLineTo(v_endpoint.X, v_endpoint.Y)
            Case Shield.LineTypes.Engrailed, _
                    Shield.LineTypes.Invected
                dBulgeLineHeight = v_endpoint.Y - v_startpoint.Y
                ' These use m_dblEmbattledIndent directly and are not in the swap list, so
                ' v_startpoint stays the top of the side.
                numberOfBulges = Math.Floor(CDbl(dBulgeLineHeight / m_dblEmbattledIndent))
                If numberOfBulges Mod 2 = 1 Then
                    numberOfBulges = numberOfBulges - 1
                End If
                dBulgeHeight = dBulgeLineHeight / numberOfBulges

                If v_bReverse = True Then
                Else
                    If v_linetype = Shield.LineTypes.Invected Then
                        ' As in the horizontal case, the sweep direction decides which side of the
                        ' line the half circles bulge toward.
                        sweep = SweepDirection.Clockwise
                    Else
                        sweep = SweepDirection.Counterclockwise
                    End If

                    lastBulgeY = v_startpoint.Y
                    For iBulge = 1 To CInt(numberOfBulges / 2) Step 1
                        ' The radius equals dBulgeHeight and each endpoint is 2 × dBulgeHeight
                        ' lower, so every arc is a half circle.
                        r_clipPath.addArcTo(New Point(v_startpoint.X, lastBulgeY + dBulgeHeight * 2), _
                                sweep, dBulgeHeight)
                        lastBulgeY = lastBulgeY + (dBulgeHeight * 2)
                    Next
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Gives the sideways shift DrawSquare applies to a corner for the line type of the vertical
    ''' side meeting it: positive for embattled and dovetailed, negative for angled, bevilled,
    ''' indented, engrailed and invected, zero otherwise. For example, with m_dblEmbattledIndent 15
    ''' and m_dblAngledIndent 10, embattled gives 7.5, indented -7.5 and angled -5.
    ''' </summary>
    Private Function StartOfVerticalLineOffsets(ByVal v_linetype As Shield.LineTypes) As Double
        Dim rtnVal As Double = 0

        Select Case v_linetype
            Case Shield.LineTypes.None
                rtnVal = 0 'No adjustment required
            Case Shield.LineTypes.Angled, _
                    Shield.LineTypes.Bevilled
                rtnVal = -m_dblAngledIndent / 2
            Case Shield.LineTypes.Embattled
                rtnVal = m_dblEmbattledIndent / 2
            Case Shield.LineTypes.Dovetailed
                rtnVal = m_dblEmbattledIndent / 2
            Case Shield.LineTypes.Indented
                rtnVal = -m_dblEmbattledIndent / 2
            Case Shield.LineTypes.Engrailed, _
                    Shield.LineTypes.Invected
                rtnVal = -m_dblEmbattledIndent / 2
            Case Shield.LineTypes.Ragully
                rtnVal = 0
            Case Else
                rtnVal = 0
        End Select
        Return rtnVal
    End Function

End Class
