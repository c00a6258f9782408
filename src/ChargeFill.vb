' Models a heraldic fill, meaning a plain tincture, a fur or a two-tincture pattern, and turns it
' into two outputs. Blazon gives a text phrase through getTinctureName, and GetFill gives a Brush.
' Blazon, GetFill, Masoned and CreateChequy all read the same three fields through the properties,
' so those properties should be set before either output is asked for. Each pattern builder
' renders shapes into a new 800x500 WriteableBitmap and calls Invalidate. It then wraps the bitmap
' in an unstretched ImageBrush and, for any transform other than None, attaches the group built by
' TextureTransform.
Imports System.IO.IsolatedStorage
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports System.Windows.Markup
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Xml.Linq

Public Class ChargeFill

    ''' <summary>
    ''' Blazon and GetFill both branch on this value. Tincture reads only TincValue1, while Chequy
    ''' and Masoned read both tinctures.
    ''' </summary>
    Public Enum FillTypes
        Tincture = 0
        Chequy = 1
        Masoned = 2
    End Enum

    ''' <summary>
    ''' GetSolidColour has a colour for only seven of these values. Tenne, Sanguine and Murrey get
    ''' no pattern in GetFill, so they end up mid grey there.
    ''' </summary>
    Public Enum BaseTinctures
        Sable = 0
        Gules = 1
        Azure = 2
        Vert = 3
        Purpure = 4
        Gold = 5
        Argent = 6
        Ermine = 7
        Ermines = 8
        Erminois = 9
        Potent = 10
        CounterPotent = 11
        vair = 12
        Tenne = 13
        Sanguine = 14
        Murrey = 15
    End Enum

    ''' <summary>
    ''' GetFill passes this straight through to the pattern builders, which hand it to
    ''' TextureTransform. Plain solid-colour brushes ignore it.
    ''' </summary>
    Public Enum FillTransform
        None = 0
        Bend = 1
        Sinister = 2
        Small = 3
    End Enum

    ''' <summary>
    ''' Until FillType is set, this holds the enum default, Tincture (0), so a new instance renders
    ''' plain gules.
    ''' </summary>
    Private ChargeFillType As FillTypes
    Private TincValue1 As BaseTinctures = BaseTinctures.Gules
    Private TincValue2 As BaseTinctures = BaseTinctures.Argent

    Public Property FillType() As FillTypes
        Get
            Return ChargeFillType
        End Get
        Set(ByVal value As FillTypes)
            ChargeFillType = value
        End Set
    End Property
    Public Property TinctureValue1() As BaseTinctures
        Get
            Return TincValue1
        End Get
        Set(ByVal value As BaseTinctures)
            TincValue1 = value
        End Set
    End Property
    Public Property TinctureValue2() As BaseTinctures
        Get
            Return TincValue2
        End Get
        Set(ByVal value As BaseTinctures)
            TincValue2 = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the phrase from the fill kind and the tincture names. For example, Chequy with Gules
    ''' and Argent gives "chequy gules and argent". Case Else is reached only when an integer
    ''' outside FillTypes has been cast into the field.
    ''' </summary>
    Public Function Blazon() As String
        Dim res As String = ""
        Select Case ChargeFillType
            Case FillTypes.Tincture
                res = getTinctureName(TincValue1)
            Case FillTypes.Chequy
                res = "chequy " & getTinctureName(TincValue1) & " and " & getTinctureName(TincValue2)
            Case FillTypes.Masoned
                res = "masoned " & getTinctureName(TincValue1) & " and " & getTinctureName(TincValue2)
            Case Else
                res = "Unknown"
        End Select

        Return res
    End Function
    ''' <summary>
    ''' Gold maps to "or", and CounterPotent maps to the two words "counter potent". A value outside
    ''' the enum gives the braced "{Unknown}", which differs from the "Unknown" that Blazon returns.
    ''' </summary>
    Private Function getTinctureName(ByVal tincture As BaseTinctures) As String
        Dim res As String = ""

        Select Case tincture
            Case BaseTinctures.Azure
                res = "azure"
            Case BaseTinctures.Gules
                res = "gules"
            Case BaseTinctures.Murrey
                res = "murrey"
            Case BaseTinctures.Purpure
                res = "purpure"
            Case BaseTinctures.Sable
                res = "sable"
            Case BaseTinctures.Sanguine
                res = "sanguine"
            Case BaseTinctures.Tenne
                res = "tenne"
            Case BaseTinctures.Vert
                res = "vert"

            Case BaseTinctures.Argent
                res = "argent"
            Case BaseTinctures.Gold
                res = "or"
            Case BaseTinctures.Ermine
                res = "ermine"
            Case BaseTinctures.Ermines
                res = "ermines"
            Case BaseTinctures.Erminois
                res = "erminois"

            Case BaseTinctures.Potent
                res = "potent"
            Case BaseTinctures.CounterPotent
                res = "counter potent"

            Case BaseTinctures.vair
                res = "vair"
            Case Else
                res = "{Unknown}"
        End Select

        Return res
    End Function

    ''' <summary>
    ''' Every call builds a new brush, and for patterns a new bitmap, so callers that reuse a fill
    ''' should keep the returned brush rather than call this repeatedly.
    ''' </summary>
    Public Function GetFill(ByVal fillTrans As FillTransform) As System.Windows.Media.Brush
        Select Case ChargeFillType
            Case FillTypes.Chequy
                Return CreateChequy(fillTrans)
            Case FillTypes.Masoned
                Return Masoned(fillTrans)
            Case FillTypes.Tincture
                ' The furs take fixed colours and ignore TincValue2. Ermine draws black spots on
                ' white, Ermines draws white spots on black, and Erminois draws black spots on
                ' yellow.
                Select Case TincValue1
                    Case BaseTinctures.Gules, BaseTinctures.Argent, BaseTinctures.Azure, BaseTinctures.Sable, BaseTinctures.Vert, _
                            BaseTinctures.Gold, BaseTinctures.Purpure
                        Return New System.Windows.Media.SolidColorBrush(GetSolidColour(TincValue1))
                    Case BaseTinctures.Ermine
                        Return CreateFur(System.Windows.Media.Color.FromArgb(255, 255, 255, 255), System.Windows.Media.Color.FromArgb(255, 0, 0, 0), fillTrans)
                    Case BaseTinctures.Ermines
                        Return CreateFur(System.Windows.Media.Color.FromArgb(255, 0, 0, 0), System.Windows.Media.Color.FromArgb(255, 255, 255, 255), fillTrans)
                    Case BaseTinctures.Erminois
                        Return CreateFur(System.Windows.Media.Color.FromArgb(255, 255, 255, 0), System.Windows.Media.Color.FromArgb(255, 0, 0, 0), fillTrans)
                    Case BaseTinctures.Potent
                        Return CreatePotent(fillTrans)
                    Case BaseTinctures.CounterPotent
                        Return CreateCounterPotent(fillTrans)
                    Case BaseTinctures.vair
                        Return CreateVair(fillTrans)
                    Case Else
                        ' Tenne, Sanguine, Murrey and values outside the enum land here. Because
                        ' texture is empty, the result is opaque mid grey, the same colour
                        ' GetSolidColour uses for unknowns.
                        Dim texture As String = ""
                        If texture = "" Then
                            Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 128, 128, 128))
                        Else
                            Dim fillB As System.Windows.Media.ImageBrush = New System.Windows.Media.ImageBrush()
                            fillB.ImageSource = New System.Windows.Media.Imaging.BitmapImage(New Uri(texture, UriKind.Relative))

                            fillB.Stretch = Stretch.None
                            fillB.AlignmentX = System.Windows.Media.AlignmentX.Left
                            fillB.AlignmentY = System.Windows.Media.AlignmentY.Top

                            Return fillB
                        End If

                End Select
            ' Only a FillTypes value outside the declared three reaches this branch.
            Case Else
                Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 128, 128, 128))
        End Select

    End Function
    ''' <summary>
    ''' Draws white bell-shaped cups on a blue ground. Each cup is 40 wide and 40 tall, with a
    ''' 20-wide neck from x 10 to 30.
    ''' </summary>
    Private Function CreateVair(ByVal fillTrans As FillTransform) As System.Windows.Media.Brush
        Dim res As WriteableBitmap = New WriteableBitmap(800, 500)

        Dim base As Rectangle = New Shapes.Rectangle()
        base.Width = 800
        base.Height = 500
        base.Fill = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 0, 0, 255))

        ' The ground rectangle is rendered first so that the cups drawn later sit on top of it.
        res.Render(base, New TranslateTransform())
        res.Invalidate()

        Dim vairFigure As Polyline = New Polyline()
        vairFigure.Points.Add(New System.Windows.Point(0, 40))
        vairFigure.Points.Add(New System.Windows.Point(10, 35))
        vairFigure.Points.Add(New System.Windows.Point(10, 10))
        vairFigure.Points.Add(New System.Windows.Point(20, 0))
        vairFigure.Points.Add(New System.Windows.Point(30, 10))
        vairFigure.Points.Add(New System.Windows.Point(30, 35))
        vairFigure.Points.Add(New System.Windows.Point(40, 40))
        ' The Polyline has no stroke, so only its fill shows, and the fill closes the outline from
        ' (40,40) back to (0,40).
        vairFigure.Fill = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 255, 255, 255))

        ' A single transform is reused for every copy. Render applies its current X and Y at each
        ' call, so changing them between calls places each copy separately.
        Dim trans As TranslateTransform = New TranslateTransform()

        For vert As Integer = 0 To 9
            For hor As Integer = 0 To 30
                Dim x, y As Integer
                If hor Mod 2 = 0 Then
                    y = vert * 80
                Else
                    y = vert * 80 + 40
                End If
                ' Columns step 20 px and start at x = -20, so the first cup is half cut off at the
                ' left edge. Odd columns drop 40 px. For example, hor = 3, vert = 2 gives x = 40
                ' and y = 200.
                x = (hor - 1) * 20

                trans.X = x
                trans.Y = y
                res.Render(vairFigure, trans)
            Next
        Next

        ' Invalidate makes everything rendered so far appear in the bitmap before it is used as
        ' the brush image.
        res.Invalidate()

        Dim fillB As System.Windows.Media.ImageBrush = New System.Windows.Media.ImageBrush()
        fillB.ImageSource = res


        fillB.Stretch = Stretch.None
        If fillTrans <> FillTransform.None Then fillB.Transform = TextureTransform(fillTrans, base.Width, base.Height)

        Return fillB
    End Function
    ''' <summary>
    ''' Lays a white inverted-T over a white upright T in every 40x50 cell on a blue ground. The
    ''' inverted-T has its stem at y 0-10 and its bar at y 10-20, and the upright T has its bar at y
    ''' 25-35 and its stem at y 35-45.
    ''' </summary>
    Private Function CreateCounterPotent(ByVal fillTrans As FillTransform) As System.Windows.Media.Brush
        Dim res As WriteableBitmap = New WriteableBitmap(800, 500)

        Dim base As Rectangle = New Shapes.Rectangle()
        base.Width = 800
        base.Height = 500
        base.Fill = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 0, 0, 255))

        res.Render(base, New TranslateTransform())

        Dim potentFigure As Polyline = New Polyline()
        potentFigure.Points.Add(New System.Windows.Point(10, 0))
        potentFigure.Points.Add(New System.Windows.Point(10, 10))
        potentFigure.Points.Add(New System.Windows.Point(0, 10))
        potentFigure.Points.Add(New System.Windows.Point(0, 20))
        potentFigure.Points.Add(New System.Windows.Point(30, 20))
        potentFigure.Points.Add(New System.Windows.Point(30, 10))
        potentFigure.Points.Add(New System.Windows.Point(20, 10))
        potentFigure.Points.Add(New System.Windows.Point(20, 0))
        potentFigure.Fill = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 255, 255, 255))

        Dim potentFigure2 As Polyline = New Polyline()
        potentFigure2.Points.Add(New System.Windows.Point(0, 25))
        potentFigure2.Points.Add(New System.Windows.Point(30, 25))
        potentFigure2.Points.Add(New System.Windows.Point(30, 35))
        potentFigure2.Points.Add(New System.Windows.Point(20, 35))
        potentFigure2.Points.Add(New System.Windows.Point(20, 45))
        potentFigure2.Points.Add(New System.Windows.Point(10, 45))
        potentFigure2.Points.Add(New System.Windows.Point(10, 35))
        potentFigure2.Points.Add(New System.Windows.Point(0, 35))
        potentFigure2.Fill = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 255, 255, 255))

        Dim trans As TranslateTransform = New TranslateTransform()

        ' Nineteen columns and ten rows reach x = 18*40 + 30 = 750 and y = 9*50 + 45 = 495.
        For vert As Integer = 0 To 9
            Dim y As Integer = vert * 50
            For hor As Integer = 0 To 18
                Dim x As Integer = hor * 40
                trans.X = x
                trans.Y = y

                ' Both figures share the same translate, so their relative 5 px gap stays fixed in
                ' every cell.
                res.Render(potentFigure, trans)
                res.Render(potentFigure2, trans)
            Next
        Next

        res.Invalidate()

        Dim fillB As System.Windows.Media.ImageBrush = New System.Windows.Media.ImageBrush()
        fillB.ImageSource = res

        fillB.Stretch = Stretch.None
        If fillTrans <> FillTransform.None Then fillB.Transform = TextureTransform(fillTrans, base.Width, base.Height)

        Return fillB
    End Function
    ''' <summary>
    ''' Draws only the inverted-T potent figure, in rows 20 px apart. Every odd row is shifted 20 px
    ''' left, so its figures interlock with the rows above and below.
    ''' </summary>
    Private Function CreatePotent(ByVal fillTrans As FillTransform) As System.Windows.Media.Brush
        Dim res As WriteableBitmap = New WriteableBitmap(800, 500)

        Dim base As Rectangle = New Shapes.Rectangle()
        base.Width = 800
        base.Height = 500
        base.Fill = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 0, 0, 255))

        res.Render(base, New TranslateTransform())


        Dim potentFigure As Polyline = New Polyline()
        potentFigure.Points.Add(New System.Windows.Point(10, 0))
        potentFigure.Points.Add(New System.Windows.Point(10, 10))
        potentFigure.Points.Add(New System.Windows.Point(0, 10))
        potentFigure.Points.Add(New System.Windows.Point(0, 20))
        potentFigure.Points.Add(New System.Windows.Point(30, 20))
        potentFigure.Points.Add(New System.Windows.Point(30, 10))
        potentFigure.Points.Add(New System.Windows.Point(20, 10))
        potentFigure.Points.Add(New System.Windows.Point(20, 0))
        potentFigure.Fill = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 255, 255, 255))

        Dim trans As TranslateTransform = New TranslateTransform()

        For vert As Integer = 0 To 21
            Dim y As Integer = vert * 20

            For hor As Integer = 0 To 18
                Dim x As Integer = hor * 40

                ' For example, vert = 1 gives y = 20, and its first figure starts at x = -20, half
                ' outside the bitmap.
                If vert Mod 2 = 1 Then x = x - 20

                trans.X = x
                trans.Y = y

                res.Render(potentFigure, trans)
            Next
        Next

        res.Invalidate()

        Dim fillB As System.Windows.Media.ImageBrush = New System.Windows.Media.ImageBrush()
        fillB.ImageSource = res

        fillB.Stretch = Stretch.None

        If fillTrans <> FillTransform.None Then fillB.Transform = TextureTransform(fillTrans, base.Width, base.Height)

        Return fillB
    End Function
    ''' <summary>
    ''' bgColor fills the ground and fur colours the spots. Each spot is three 5 px dots above a
    ''' triangle tail.
    ''' </summary>
    Private Function CreateFur(ByVal bgColor As System.Windows.Media.Color, ByVal fur As System.Windows.Media.Color, ByVal fillTrans As FillTransform) As System.Windows.Media.Brush
        Dim res As WriteableBitmap = New WriteableBitmap(800, 500)

        Dim base As Rectangle = New Shapes.Rectangle()
        base.Width = 800
        base.Height = 500
        base.Fill = New SolidColorBrush(bgColor)

        res.Render(base, New TranslateTransform())

        Dim ball As Ellipse = New Ellipse()
        ball.Width = 5
        ball.Height = 5
        ball.Fill = New SolidColorBrush(fur)

        Dim trans As TranslateTransform = New TranslateTransform()

        Dim elipticFigure As Polyline = New Polyline()
        elipticFigure.Points.Add(New System.Windows.Point(17, 5))
        elipticFigure.Points.Add(New System.Windows.Point(12, 25))
        elipticFigure.Points.Add(New System.Windows.Point(22, 25))
        elipticFigure.Fill = New SolidColorBrush(fur)

        ' Columns are 20 px apart and odd columns drop 25 px, which staggers the spots. Rows
        ' repeat every 50 px, and nine rows reach y = 8*50 + 25 = 425 before the spot offsets are
        ' added.
        For vert As Integer = 0 To 8
            For hor As Integer = 0 To 30
                Dim x As Integer = hor * 20

                Dim y As Integer
                If hor Mod 2 = 0 Then
                    y = vert * 50
                Else
                    y = vert * 50 + 25
                End If

                ' The three dots sit at (10,10), (15,5) and (20,10) relative to the cell, forming
                ' a small arch.
                trans.X = x + 10
                trans.Y = y + 10
                res.Render(ball, trans)

                trans.X = x + 15
                trans.Y = y + 5
                res.Render(ball, trans)

                trans.X = x + 20
                trans.Y = y + 10
                res.Render(ball, trans)

                ' Translating the triangle by (x, y + 10) places its apex at (x + 17, y + 15),
                ' just under the middle dot, and its base at y + 35.
                trans.X = x
                trans.Y = y + 10
                res.Render(elipticFigure, trans)
            Next
        Next

        res.Invalidate()

        Dim fillB As System.Windows.Media.ImageBrush = New System.Windows.Media.ImageBrush()
        fillB.ImageSource = res

        fillB.Stretch = Stretch.None
        If fillTrans <> FillTransform.None Then fillB.Transform = TextureTransform(fillTrans, base.Width, base.Height)

        Return fillB
    End Function
    ''' <summary>
    ''' Draws brickwork. The ground is TincValue1, and the 2 px mortar lines are TincValue2.
    ''' </summary>
    Private Function Masoned(ByVal fillTrans As FillTransform) As System.Windows.Media.Brush
        Dim base As Rectangle = New Shapes.Rectangle()
        Dim res As WriteableBitmap = New WriteableBitmap(800, 500)

        base.Width = 800
        base.Height = 500
        base.Fill = New SolidColorBrush(GetSolidColour(TincValue1))

        res.Render(base, New TranslateTransform())

        Dim trans As TranslateTransform = New TranslateTransform()
        trans.X = 0
        trans.Y = 0
        ' Each row of bricks lies between y = rowN*20 and (rowN + 1)*20. A horizontal joint is
        ' drawn at the top of each row, and vertical joints are drawn inside it.
        For rowN As Integer = 1 To 22
            Dim horLine As Line = New Line()
            horLine.Y1 = rowN * 20.0
            horLine.Y2 = horLine.Y1

            horLine.X1 = 0
            horLine.X2 = 800

            horLine.StrokeThickness = 2
            horLine.Stroke = New SolidColorBrush(GetSolidColour(TincValue2))

            res.Render(horLine, trans)

            For columnI As Integer = 0 To 16
                Dim verLine As Line = New Line()
                verLine.Y1 = horLine.Y1
                verLine.Y2 = (rowN + 1) * 20.0
                ' Odd rows shift their joints by half a 40 px brick. For example, rowN = 1 gives x
                ' = 20, 60, 100 and so on, while rowN = 2 gives x = 0, 40, 80 and so on, which
                ' makes the staggered bond.
                verLine.X1 = (columnI + (rowN Mod 2) * 0.5) * 40
                verLine.X2 = verLine.X1


                verLine.StrokeThickness = 2
                verLine.Stroke = New SolidColorBrush(GetSolidColour(TincValue2))

                res.Render(verLine, trans)
            Next
        Next

        res.Invalidate()

        Dim fillB As System.Windows.Media.ImageBrush = New System.Windows.Media.ImageBrush()
        fillB.ImageSource = res

        fillB.Stretch = Stretch.None
        If fillTrans <> FillTransform.None Then fillB.Transform = TextureTransform(fillTrans, base.Width, base.Height)

        Return fillB
    End Function
    ''' <summary>
    ''' Makes a checkerboard of 20 px squares, with TincValue1 as the ground and TincValue2 as the
    ''' squares.
    ''' </summary>
    Private Function CreateChequy(ByVal fillTrans As FillTransform) As System.Windows.Media.Brush
        Dim base As Rectangle = New Shapes.Rectangle()
        Dim res As WriteableBitmap = New WriteableBitmap(800, 500)

        base.Width = 800
        base.Height = 500
        base.Fill = New SolidColorBrush(GetSolidColour(TincValue1))

        res.Render(base, New TranslateTransform())

        Dim square As Rectangle = New Shapes.Rectangle()
        square.Width = 20
        square.Height = 20
        square.Fill = New SolidColorBrush(GetSolidColour(TincValue2))
        ' The Canvas offsets are fixed at zero because each square is positioned entirely by the
        ' translate passed to Render.
        square.SetValue(Canvas.TopProperty, 0.0)
        square.SetValue(Canvas.LeftProperty, 0.0)

        Dim trans As TranslateTransform = New TranslateTransform()

        For rowN As Integer = 0 To 12
            For columnI As Integer = 0 To 30
                Dim x As Integer = columnI * 20
                Dim y As Integer

                ' Squares go into every column, but odd columns drop 20 px and each column repeats
                ' every 40 px vertically, so TincValue2 squares alternate with ground squares. For
                ' example, columnI = 1, rowN = 0 gives (20, 20).
                If columnI Mod 2 = 0 Then
                    y = rowN * 40
                Else
                    y = rowN * 40 + 20
                End If

                trans.X = x
                trans.Y = y

                res.Render(square, trans)
            Next
        Next

        res.Invalidate()

        Dim fillB As System.Windows.Media.ImageBrush = New System.Windows.Media.ImageBrush()
        fillB.ImageSource = res

        fillB.Stretch = Stretch.None
        If fillTrans <> FillTransform.None Then fillB.Transform = TextureTransform(fillTrans, base.Width, base.Height)

        Return fillB
    End Function

    ''' <summary>
    ''' This is Shared, so it can be used without an instance. Only the seven plain tinctures have
    ''' colours. Furs and the other stains return grey, so a chequy or masoned fill using them
    ''' renders grey.
    ''' </summary>
    Public Shared Function GetSolidColour(ByVal baseColor As BaseTinctures) As System.Windows.Media.Color
        Select Case baseColor
            Case BaseTinctures.Sable
                Return System.Windows.Media.Color.FromArgb(255, 0, 0, 0)
            Case BaseTinctures.Gules
                Return System.Windows.Media.Color.FromArgb(255, 255, 0, 0)
            Case BaseTinctures.Azure
                Return System.Windows.Media.Color.FromArgb(255, 0, 0, 255)
            Case BaseTinctures.Vert
                Return System.Windows.Media.Color.FromArgb(255, 0, 255, 0)
            Case BaseTinctures.Purpure
                Return System.Windows.Media.Color.FromArgb(255, 255, 0, 255)
            Case BaseTinctures.Gold
                Return System.Windows.Media.Color.FromArgb(255, 255, 255, 0)
            Case BaseTinctures.Argent
                Return System.Windows.Media.Color.FromArgb(255, 255, 255, 255)
            Case Else
                Return System.Windows.Media.Color.FromArgb(255, 128, 128, 128) 'grey for unknown
        End Select

    End Function
    ''' <summary>
    ''' The brush is never stretched, so scaling or rotating it here changes the size or angle of
    ''' the pattern on the charge. The returned group is empty for None, although callers only ask
    ''' for other values.
    ''' </summary>
    Private Function TextureTransform(ByVal fillTrans As FillTransform, ByVal w As Double, ByVal h As Double) As System.Windows.Media.TransformGroup
        Dim res As System.Windows.Media.TransformGroup = New TransformGroup()

        Select Case fillTrans
            Case ChargeFill.FillTransform.None
            ' Halving both axes makes each pattern cell half its drawn size, so a 20 px chequy
            ' square shows as 10 px.
            Case ChargeFill.FillTransform.Small
                Dim s As ScaleTransform = New ScaleTransform()
                s.ScaleX = 0.5
                s.ScaleY = 0.5

                res.Children.Add(s)
            ' The rotation turns the 800x500 image -45 degrees about its centre (400, 250).
            ' Because the translate comes after it in the group, the rotated image is then shifted
            ' 220 px up.
            Case ChargeFill.FillTransform.Bend
                Dim rot As RotateTransform = New RotateTransform()
                rot.CenterX = w / 2
                rot.CenterY = h / 2
                rot.Angle = -45

                res.Children.Add(rot)

                Dim transl As TranslateTransform = New TranslateTransform()
                transl.X = 0
                transl.Y = -220

                res.Children.Add(transl)
            ' This mirrors Bend: a +45 degree turn about the same centre, followed by a 220 px
            ' shift downward.
            Case ChargeFill.FillTransform.Sinister
                Dim rot As RotateTransform = New RotateTransform()
                rot.CenterX = w / 2
                rot.CenterY = h / 2
                rot.Angle = +45

                res.Children.Add(rot)

                Dim transl As TranslateTransform = New TranslateTransform()
                transl.X = 0
                transl.Y = 220

                res.Children.Add(transl)
        End Select

        Return res
    End Function

End Class
