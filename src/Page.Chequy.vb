' Builds the Chequy picker panel: a header with a rule, two rows of five clickable two-by-two
' checker swatches, a Masoned header with one row of six masoned swatches, and a Back button.
' miniChequyBox draws each checker swatch as a small positioned canvas, while the masoned swatches
' come from miniMasonedBox. Each swatch gets a hand cursor, an integer Tag and a left-button-up
' handler, either SetChequyColour or SetMasonedColour, so the Tag is the only thing telling apart
' swatches that share a handler.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes

Partial Public Class Page
    Inherits UserControl

#Region "Chequy"
    ''' <summary>
    ''' Returns a 20 by 20 canvas placed at (v_left, v_top) and holding four 10-unit squares in two
    ''' rows and two columns; the canvas itself is given no size, so its visible extent comes only
    ''' from the squares.
    ''' </summary>
    Private Function miniChequyBox(ByVal v_top As Double, ByVal v_left As Double, _
        ByVal v_tinc1 As ChargeFill.BaseTinctures, ByVal v_tinc2 As ChargeFill.BaseTinctures) As Canvas
        Dim box As Canvas = New Canvas()
        Dim myRectangle As Rectangle
        box.SetValue(Canvas.TopProperty, v_top)
        box.SetValue(Canvas.LeftProperty, v_left)

        Dim j As Integer = 0
        ' Both Do...Loop While loops run their body before testing, and the bound of 1 gives
        ' exactly two passes each, so four squares are always added.
        Do
            Dim i As Integer = 0
            Do
                myRectangle = New Rectangle()
                ' Row j sets the vertical offset and column i the horizontal one, so the square
                ' with i = 1 and j = 0 sits at left 10, top 0.
                myRectangle.SetValue(Canvas.TopProperty, j * 10.0)
                myRectangle.SetValue(Canvas.LeftProperty, i * 10.0)
                myRectangle.Height = 10.0
                myRectangle.Width = 10.0
                'Assign Brush colors
                If (i + j) Mod 2 = 0 Then
                    ' Squares where i + j is even, (0,0) and (1,1), take v_tinc1; the odd ones,
                    ' (1,0) and (0,1), take v_tinc2, which gives the diagonal checker pattern.
                    myRectangle.Fill = New SolidColorBrush(ChargeFill.GetSolidColour(v_tinc1))
                Else
                    myRectangle.Fill = New SolidColorBrush(ChargeFill.GetSolidColour(v_tinc2))
                End If

                box.Children.Add(myRectangle)
                i = i + 1
            Loop While i <= 1
            j = j + 1
        Loop While j <= 1

        Return box
    End Function
    Private Sub DrawOtherFillSelections()
        '
        'Chequy
        '
        Chequy.Children.Clear()

        Dim tb0 As TextBlock = New TextBlock()
        tb0.SetValue(Canvas.TopProperty, 10.0)
        tb0.SetValue(Canvas.LeftProperty, 20.0)
        tb0.Text = "Chequy"
        Chequy.Children.Add(tb0)
        ' The rule runs from x 70 to 230 at y 18, starting just right of the header text and level
        ' with it.
        Dim l0 As Line = New Line()
        l0.X1 = 70.0
        l0.Y1 = 18.0
        l0.Y2 = 18.0
        l0.X2 = 230.0
        l0.Stroke = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
        l0.StrokeThickness = 1.0
        Chequy.Children.Add(l0)

        ' The first row sits at top 30 and pairs each tincture with Argent; left offsets step by
        ' 30, leaving a 10-unit gap between 20-unit swatches.
        Dim c As Canvas = miniChequyBox(30.0, 20.0, ChargeFill.BaseTinctures.Sable, ChargeFill.BaseTinctures.Argent)
        c.Cursor = Cursors.Hand
        ' Across this row the units digit of the Tag stays 6 while the hundreds change with the
        ' first tincture: Sable 6, Gules 106, Azure 206, Vert 306, Purpure 406.
        c.Tag = 6
        AddHandler c.MouseLeftButtonUp, AddressOf SetChequyColour
        Chequy.Children.Add(c)

        c = miniChequyBox(30.0, 50.0, ChargeFill.BaseTinctures.Azure, ChargeFill.BaseTinctures.Argent)
        c.Cursor = Cursors.Hand
        c.Tag = 206
        AddHandler c.MouseLeftButtonUp, AddressOf SetChequyColour
        Chequy.Children.Add(c)

        c = miniChequyBox(30.0, 80.0, ChargeFill.BaseTinctures.Gules, ChargeFill.BaseTinctures.Argent)
        c.Cursor = Cursors.Hand
        c.Tag = 106
        AddHandler c.MouseLeftButtonUp, AddressOf SetChequyColour
        Chequy.Children.Add(c)

        c = miniChequyBox(30.0, 110.0, ChargeFill.BaseTinctures.Vert, ChargeFill.BaseTinctures.Argent)
        c.Cursor = Cursors.Hand
        c.Tag = 306
        AddHandler c.MouseLeftButtonUp, AddressOf SetChequyColour
        Chequy.Children.Add(c)

        c = miniChequyBox(30.0, 140.0, ChargeFill.BaseTinctures.Purpure, ChargeFill.BaseTinctures.Argent)
        c.Cursor = Cursors.Hand
        c.Tag = 406
        AddHandler c.MouseLeftButtonUp, AddressOf SetChequyColour
        Chequy.Children.Add(c)


        ' The second row sits 30 lower and repeats the same five tinctures paired with Gold, whose
        ' Tags keep the same hundreds but end in 5 instead of 6.
        c = miniChequyBox(60.0, 20.0, ChargeFill.BaseTinctures.Sable, ChargeFill.BaseTinctures.Gold)
        c.Cursor = Cursors.Hand
        c.Tag = 5
        AddHandler c.MouseLeftButtonUp, AddressOf SetChequyColour
        Chequy.Children.Add(c)

        c = miniChequyBox(60.0, 50.0, ChargeFill.BaseTinctures.Azure, ChargeFill.BaseTinctures.Gold)
        c.Cursor = Cursors.Hand
        c.Tag = 205
        AddHandler c.MouseLeftButtonUp, AddressOf SetChequyColour
        Chequy.Children.Add(c)

        c = miniChequyBox(60.0, 80.0, ChargeFill.BaseTinctures.Gules, ChargeFill.BaseTinctures.Gold)
        c.Cursor = Cursors.Hand
        c.Tag = 105
        AddHandler c.MouseLeftButtonUp, AddressOf SetChequyColour
        Chequy.Children.Add(c)

        c = miniChequyBox(60.0, 110.0, ChargeFill.BaseTinctures.Vert, ChargeFill.BaseTinctures.Gold)
        c.Cursor = Cursors.Hand
        c.Tag = 305
        AddHandler c.MouseLeftButtonUp, AddressOf SetChequyColour
        Chequy.Children.Add(c)

        c = miniChequyBox(60.0, 140.0, ChargeFill.BaseTinctures.Purpure, ChargeFill.BaseTinctures.Gold)
        c.Cursor = Cursors.Hand
        c.Tag = 405
        AddHandler c.MouseLeftButtonUp, AddressOf SetChequyColour
        Chequy.Children.Add(c)

        Dim tb As TextBlock = New TextBlock()
        tb.SetValue(Canvas.TopProperty, 160.0)
        tb.SetValue(Canvas.LeftProperty, 20.0)
        tb.Text = "Masoned"
        Chequy.Children.Add(tb)
        ' This rule starts at x 80 instead of 70, leaving room for the longer Masoned label.
        Dim l4 As Line = New Line()
        l4.X1 = 80.0
        l4.Y1 = 168.0
        l4.Y2 = 168.0
        l4.X2 = 230.0
        l4.Stroke = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
        l4.StrokeThickness = 1.0
        Chequy.Children.Add(l4)

        '
        'Masoned
        '
        c = miniMasonedBox(180.0, 20.0, ChargeFill.BaseTinctures.Argent, ChargeFill.BaseTinctures.Sable)
        c.Cursor = Cursors.Hand
        c.Tag = 600
        AddHandler c.MouseLeftButtonUp, AddressOf SetMasonedColour
        Chequy.Children.Add(c)

        c = miniMasonedBox(180.0, 50.0, ChargeFill.BaseTinctures.Gold, ChargeFill.BaseTinctures.Sable)
        c.Cursor = Cursors.Hand
        c.Tag = 500
        AddHandler c.MouseLeftButtonUp, AddressOf SetMasonedColour
        Chequy.Children.Add(c)

        c = miniMasonedBox(180.0, 80.0, ChargeFill.BaseTinctures.Sable, ChargeFill.BaseTinctures.Argent)
        c.Cursor = Cursors.Hand
        ' Tags 6, 5, 106 and 105 are reused from the checker swatches with the same tincture
        ' pairs; they do not clash because these swatches call SetMasonedColour instead of
        ' SetChequyColour.
        c.Tag = 6
        AddHandler c.MouseLeftButtonUp, AddressOf SetMasonedColour
        Chequy.Children.Add(c)

        c = miniMasonedBox(180.0, 110.0, ChargeFill.BaseTinctures.Sable, ChargeFill.BaseTinctures.Gold)
        c.Cursor = Cursors.Hand
        c.Tag = 5
        AddHandler c.MouseLeftButtonUp, AddressOf SetMasonedColour
        Chequy.Children.Add(c)

        c = miniMasonedBox(180.0, 140.0, ChargeFill.BaseTinctures.Gules, ChargeFill.BaseTinctures.Argent)
        c.Cursor = Cursors.Hand
        c.Tag = 106
        AddHandler c.MouseLeftButtonUp, AddressOf SetMasonedColour
        Chequy.Children.Add(c)

        c = miniMasonedBox(180.0, 170.0, ChargeFill.BaseTinctures.Gules, ChargeFill.BaseTinctures.Gold)
        c.Cursor = Cursors.Hand
        c.Tag = 105
        AddHandler c.MouseLeftButtonUp, AddressOf SetMasonedColour
        Chequy.Children.Add(c)
        '
        'Back Button
        '
        Dim btnBack As Button = New Button
        btnBack.Content = "Back"
        ' The Back button is placed near the bottom at top 385, and a click hands control to
        ' ShowTinctureOptions.
        btnBack.SetValue(Canvas.TopProperty, 385.0)
        btnBack.SetValue(Canvas.LeftProperty, 20.0)

        btnBack.Width = 75
        AddHandler btnBack.Click, AddressOf ShowTinctureOptions
        Chequy.Children.Add(btnBack)

    End Sub

#End Region
End Class
