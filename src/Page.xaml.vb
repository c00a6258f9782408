' A browser-hosted XAML page for designing a heraldic shield: it holds the shield being edited,
' draws its field division and charges into layered canvases, builds small tool shields that start
' adding a division or a charge, and marks the selected area with a fading dashed outline. The
' constructor sets the geometry fields that all drawing depends on. The Loaded handler then loads
' position groups and the saved shield, lays out the tools, and draws the main shield and
' selection, in that order. Each main-shield redraw pushes blazon text to a browser script
' function. Click handlers, ShowSelection and the delete tool all share m_selectedScreenItem.
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Ink
Imports System.Windows.Shapes
Imports System.Windows.Media.Animation
Imports System.Windows.Threading
Imports System.Windows.Browser

<ScriptableType()> _
Partial Public Class Page
    Inherits UserControl

#Region "declarations"

    Private Const CONTROL_AREA_HEIGHT As Double = 510
    Private Const STORAGE_FILENAME As String = "torletix_shield2.txt"
    Private Const m_sSHIELDDATA As String = "http://www.shieldsite.example/shielddata.php"
    ''' <summary>
    ''' Position passed to AddSubOrdinary when building the small delete-tool preview for a selected
    ''' sub-ordinary.
    ''' </summary>
    Private Const DEFAULT_SHIELD_POS As Integer = 1

    Private m_bInitialised As Boolean = False
    ''' <summary>
    ''' Read from the App at construction and used as a tier: above 1 shows the division tool, above
    ''' Party shows the charge tool, and Transition or higher makes DrawShieldField draw charges.
    ''' </summary>
    Private m_iShieldMode As Integer
    ''' <summary>
    ''' The shield being edited, drawn by DrawMainShield. ShowSelection and ShowDeleteShield look up
    ''' the selected charge by index in it.
    ''' </summary>
    Private m_theShield As Shield = New Shield
    Private m_SelectionStroke As Integer
    Private m_SelectionColour As Color
    ''' <summary>
    ''' Main shield geometry in pixels, fixed once in the constructor and read by the drawing code.
    ''' </summary>
    Private m_dblShieldTop As Double
    Private m_dblShieldLeft As Double
    Private m_dblShieldWidth As Double
    Private m_dblChiefHeight As Double
    Private m_dblShieldHeight As Double
    Private m_dblAngledIndent As Double
    Private m_dblEmbattledIndent As Double


    Private m_bEnableAreaSelection As Boolean
    ''' <summary>
    ''' Current selection. For DivisionOfField, itemNum picks the part of the field (1 or 2 in
    ''' DrawPerSaltireSelection). For Charge, it is the index passed to m_theShield.GetCharge.
    ''' </summary>
    Private m_selectedScreenItem As screenItem
    Private m_iPopupPageID As Integer

    Private m_iDivFieldsPageNumber As Integer = 0
    Private m_iChargesPageNumber As Integer = 0

    Private m_devMode As Boolean = False

    ''' <summary>
    ''' Filled by LoadChargePosGroups. It is indexed through LocateChargePosItem, which yields -1
    ''' when a position has no group, and it decides which honourable ordinary a charge sits on.
    ''' </summary>
    Private m_oaChargePosGroups() As ChargePosGroup
    Private m_bScreenDisabled As Boolean = False

    Friend WithEvents ClosePopup1 As Button
    Friend WithEvents Popup2 As Canvas
    Friend WithEvents Popup2Title As TextBlock
    Friend WithEvents Icon2Area As Canvas
    Friend WithEvents Popup2ItemDetails As TextBlock
    Friend WithEvents ClosePopup2 As Button
    Friend WithEvents viewer1 As Grid

#End Region

#Region "Page Events"
    ' ****************************************************
    ' *** page events
    ' ****************************************************

    Public Sub New()
        InitializeComponent()
        ' Registers this instance with the browser under the name "Page", so script can call
        ' members marked ScriptableMember. This needs the ScriptableType attribute on the class.
        HtmlPage.RegisterScriptableObject("Page", Me)
        m_iShieldMode = CType(Application.Current, App).ShieldMode
        m_devMode = CType(Application.Current, App).DevMode

        m_theShield.DivisionOfField = Shield.FieldDivisions.None
        ' The default selection is field area 1, so ShowSelection has a valid item before any
        ' click.
        m_selectedScreenItem.areaType = utils.ScreenAreaTypes.DivisionOfField
        m_selectedScreenItem.itemNum = 1

        ' The delete tool stays hidden until a charge is selected; ShowSelection toggles it.
        DeleteSelected.Visibility = Visibility.Collapsed

        m_SelectionStroke = 5
        m_SelectionColour = Colors.White

        m_dblShieldLeft = 20
        m_dblShieldTop = 20
        m_dblShieldWidth = 320
        m_dblChiefHeight = m_dblShieldWidth / 3
        ' Example with width 320: 320/2 + sqrt(240² − 80²) = 160 + sqrt(51200) ≈ 160 + 226.27 ≈
        ' 386.27 pixels tall. The chief height is 320/3 ≈ 106.67, and both indents are 16.
        m_dblShieldHeight = (m_dblShieldWidth / 2) + Math.Sqrt(((m_dblShieldWidth * 3 / 4) ^ 2) - ((m_dblShieldWidth / 4) ^ 2))

        m_dblAngledIndent = m_dblShieldWidth / 20
        m_dblEmbattledIndent = m_dblShieldWidth / 20

        m_bInitialised = True
    End Sub

    ''' <summary>
    ''' Exposed to browser script through the registration in the constructor, so the host page can
    ''' trigger a save.
    ''' </summary>
    <ScriptableMember()> _
    Public Sub SaveShieldChanges()
        SaveCurrentShield()
    End Sub

    ''' <summary>
    ''' page loaded event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UserControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

        ' ************************
        ' first load saved shield
        LoadChargePosGroups()
        ' Position groups are loaded before the shield, because drawing charges and checking
        ' whether an ordinary is charged both look positions up in m_oaChargePosGroups.
        LoadShield()

        ' ************************
        ' next do remaining screen layout
        DrawShieldTools()

        ' Tincture and fill choosers are built once here. ShowTinctures, called at the end of
        ' ShowSelection, refreshes them for the selected item.
        DrawTinctureSelection()
        DrawOtherFillSelections()
        DrawTinctureChooserDouble()

        ' Network data is fetched only outside dev mode. The steps after it run without waiting
        ' for it.
        ShowChargeOptions()
        ' ****************************************
        ' might need some network access here
        If Not m_devMode Then LoadNetworkData()

        ' ****************************************
        ' OK, while waiting for network access
        ShowFirstOptions()
        ' The division-line chooser is drawn before the main shield, so all tool rows exist when
        ' the first selection is shown.
        DrawDivisionLinesSelection()

        ' ****************************************
        ' Draw shield and enable selection
        ShieldArea.Children.Clear()
        ' ShieldArea is cleared first so the redraw does not pile onto earlier children. Area
        ' selection is enabled before DrawMainShield runs.
        m_bEnableAreaSelection = True
        DrawMainShield()

        ' Runs after the main shield is drawn, so the outline sits over the finished drawing and
        ' the delete tool and tinctures match the default selection.
        ShowSelection()


    End Sub


#End Region

#Region "draw shield surrounds"

    ' *****************************************
    ' *** draw shield outlines
    ' *****************************************
    Private Sub DrawSurround(ByVal rectType As utils.RectTypes)
        ' Strokes the shield outline in solid black, 3 pixels wide, with a fully transparent fill
        ' (alpha 0) so the field below shows through. Surround is not cleared here, so each call
        ' adds another path.
        Dim oClipPath As New clipPath
        Dim myPath As Path = New Path
        Dim rectSurround As myRect = GetRect(rectType)

        ' ***********************
        ' draw the outline path

        AddShieldOutlinePath(oClipPath, rectSurround, True, False)

        myPath.Data = oClipPath.getPath

        myPath.Stroke = New SolidColorBrush(Color.FromArgb(255, 0, 0, 0))
        myPath.StrokeThickness = 3
        myPath.Fill = New SolidColorBrush(Color.FromArgb(0, 255, 255, 255))

        Surround.Children.Add(myPath)

    End Sub

    ''' <summary>
    ''' Builds the tool shields from one sample shield. First it is divided per bend, sable and
    ''' gules, as the division tool. Then it is reset to a plain field with a bend as the add-charge
    ''' tool.
    ''' </summary>
    Private Sub DrawShieldTools()
        Dim oShield0 As New Shield

        oShield0(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Sable, ChargeFill.BaseTinctures.Sable)
        oShield0(2).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Gules, ChargeFill.BaseTinctures.Sable)
        oShield0.DivisionOfField = Shield.FieldDivisions.PerBend

        ' Example: mode 2 passes this test. Whether the charge tool also appears depends on how
        ' the mode compares with utils.ShieldDesignMode.Party below.
        If m_iShieldMode > 1 Then
            Dim oDivArea As Canvas = SmallShield(oShield0, 20, 70)
            oDivArea.Cursor = Input.Cursors.Hand
            AddHandler oDivArea.MouseLeftButtonUp, AddressOf AddFieldDiv_handler

            AddFieldDivision.Children.Add(oDivArea)
            AddFieldDivision.Children.Add(tbCentredText("Set Field", 70, 67, 40))
            AddFieldDivision.Children.Add(tbCentredText("Division", 85, 67, 40))

        End If

        ' The same oShield0 is reused after the first SmallShield call. Its fills are reset and
        ' its division cleared, so this preview shows only a bend on a plain field.
        If m_iShieldMode > utils.ShieldDesignMode.Party Then
            ' *** quick fill add field div

            oShield0(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Sable, ChargeFill.BaseTinctures.Sable)
            oShield0(2).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Gules, ChargeFill.BaseTinctures.Sable)
            oShield0.DivisionOfField = Shield.FieldDivisions.None
            ' The -1 argument matches the one ShowDeleteShield passes to AddHonourableOrdinary.
            ' The returned index is not needed here.
            oShield0.AddHonourableOrdinary(Charge.HonourableOrdinaries.Bend, -1)

            Dim oAddOrdinary As Canvas = SmallShield(oShield0, 20, 70)
            oAddOrdinary.Cursor = Input.Cursors.Hand
            AddHandler oAddOrdinary.MouseLeftButtonUp, AddressOf AddOrdinary_handler

            AddOrdinary.Children.Add(oAddOrdinary)
            AddOrdinary.Children.Add(tbCentredText("Add", 70, 67, 40))
            AddOrdinary.Children.Add(tbCentredText("A Charge", 85, 64, 40))

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the delete tool's preview. A selected honourable ordinary or sub-ordinary is shown
    ''' in gules on a sable field. Any other selection, including field areas, gets a plain sable
    ''' shield.
    ''' </summary>
    Private Sub ShowDeleteShield()
        ' **********************************
        ' choose a delete shield to display
        ' based on the type of screen Item selected
        ' **********************************

        Dim oShield4 As New Shield
        oShield4.DivisionOfField = Shield.FieldDivisions.None
        oShield4(1).SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Sable, ChargeFill.BaseTinctures.Sable)

        oShield4.ClearCharges()

        If m_selectedScreenItem.areaType = utils.ScreenAreaTypes.Charge Then
            Dim oCharge As Charge = m_theShield.GetCharge(m_selectedScreenItem.itemNum)

            Select Case oCharge.Type

                Case Charge.ChargeType.HonourableOrdinary
                    ' **************************
                    ' HONOURABLE ORIDINARIES
                    ' return the new index, but not needed here
                    ' just display either a chevron, chief or bend 
                    ' any shape will suffice, as the image is small, 
                    ' so you can't really tell

                    Dim iPos As Integer = oShield4.AddHonourableOrdinary(oCharge.HonourableOrdinaryType, -1)
                    ' The added charge's first tincture is set to gules so it contrasts with the
                    ' sable field.
                    oShield4.GetCharge(iPos).Fill1.TinctureValue1 = ChargeFill.BaseTinctures.Gules

                Case Charge.ChargeType.SubOrdinary
                    ' **************************
                    ' SUB ORDINARIES
                    ' just display either a countercompony
                    ' any shape will suffice, as the image is small, 
                    ' so you can't really tell
                    Dim iPos As Integer = oShield4.AddSubOrdinary(oCharge.SubOrdinaryType, DEFAULT_SHIELD_POS, -1, ChargeFill.BaseTinctures.Argent)
                    oShield4.GetCharge(iPos).Fill1.TinctureValue1 = ChargeFill.BaseTinctures.Gules
            End Select

        End If

        ' DeleteSelected is cleared just before the new preview is added, so repeated selections
        ' replace the tool rather than stacking copies.
        Dim oDeleteArea As Canvas = SmallShield(oShield4, 20, 20)

        oDeleteArea.Cursor = Input.Cursors.Hand
        AddHandler oDeleteArea.MouseLeftButtonUp, AddressOf DeleteSelectedItem

        DeleteSelected.Children.Clear()

        DeleteSelected.Children.Add(oDeleteArea)
        DeleteSelected.Children.Add(tbCentredText("Delete", 70, 17, 40))

    End Sub

    ''' <summary>
    ''' Draws the outline first and then the field into ShieldArea. After that, the blazon text for
    ''' the current design is sent to the page.
    ''' </summary>
    Private Sub DrawMainShield()
        DrawSurround(utils.RectTypes.Field)
        DrawShieldField(ShieldArea, utils.RectTypes.Field, m_theShield, True)
        ' *******************************************************************************
        ' 'raise' a javascript function to the browser to update the html blazoning text
        ' *******************************************************************************

        Dim sBlazon As String = GetBlazoning()
        ' Requires the host HTML page to define a global UpdateBlazon function. The blazon string
        ' is passed as its only argument.
        Dim scptUpdateBlazon As ScriptObject = CType(HtmlPage.Window.GetProperty("UpdateBlazon"), ScriptObject)
        scptUpdateBlazon.InvokeSelf(New Object(0) {sBlazon})

    End Sub

    ''' <summary>
    ''' Shared by the main shield and the small tool shields. The shape comes from v_rectType, and
    ''' v_shield is drawn into cnvsTarget. Only PerPale and PerFess receive v_bFullDetail.
    ''' </summary>
    Private Sub DrawShieldField(ByRef cnvsTarget As Canvas, ByVal v_rectType As utils.RectTypes, ByVal v_shield As Shield, ByVal v_bFullDetail As Boolean)
        '****************************************************
        ' drawarea can redrew the entire main shield - the the division row having been selected
        ' or redraw one small shield within the division row - if the design or fill has been changed
        '****************************************************

        Dim oClipPath As New clipPath
        Dim rectShield As myRect = GetRect(v_rectType)

        AddShieldOutlinePath(oClipPath, rectShield, True, False)
        ' The canvas is clipped to the shield outline, so division shapes and charges drawn past
        ' the edge are cut off at the shield border.
        cnvsTarget.Clip = oClipPath.getPath

        ' A division value not listed here draws no field, leaving only the clip set. Barry, Paly
        ' and Bendy also take DivisionCount to set how many strips are drawn.
        Select Case v_shield.DivisionOfField
            Case Shield.FieldDivisions.None
                ' *********************************
                ' uni-coloured shield

                DrawAreaNone(cnvsTarget, rectShield, v_shield(1).Fill)

            Case Shield.FieldDivisions.PerPale
                ' *********************************
                ' Per Pale : line divides field vetically into two

                DrawAreaPerPale(cnvsTarget, rectShield, v_shield(1).Fill, v_shield(2).Fill, v_bFullDetail)

            Case Shield.FieldDivisions.PerFess
                ' *********************************
                ' Per Fess : line divides field horizontally into two

                DrawAreaPerFess(cnvsTarget, rectShield, v_shield(1).Fill, v_shield(2).Fill, v_bFullDetail)

            Case Shield.FieldDivisions.PerBend
                ' *********************************
                ' Per Bend : line divides field diagonally into two

                DrawShieldPerBend(cnvsTarget, rectShield, v_shield(1).Fill, v_shield(2).Fill)

            Case Shield.FieldDivisions.PerBendSinister
                ' *********************************
                ' Per Bend Sinister : line divides field diagonally into two

                DrawShieldPerBendSinister(cnvsTarget, rectShield, v_shield(1).Fill, v_shield(2).Fill)

            Case Shield.FieldDivisions.Quarterly
                ' *********************************
                ' Quarterly Shield

                DrawShieldQuarterly(cnvsTarget, rectShield, v_shield(1).Fill, v_shield(2).Fill)

            Case Shield.FieldDivisions.PerSaltire
                ' *************************************************
                ' Per Saltire : line divides field diagonally into two


                DrawShieldPerSaltire(cnvsTarget, rectShield, v_shield(1).Fill, v_shield(2).Fill)

            Case Shield.FieldDivisions.PerCheveron
                ' *************************************************
                ' Per Cheveron - like the Vee in the flags of New Zealand and Jamaica

                DrawShieldPerCheveron(cnvsTarget, rectShield, v_shield(1).Fill, v_shield(2).Fill)

            Case Shield.FieldDivisions.Barry
                DrawShieldBarry(cnvsTarget, rectShield, v_shield(1).Fill, v_shield(2).Fill, v_shield.DivisionCount)

            Case Shield.FieldDivisions.Gyronny
                DrawShieldGyronny(cnvsTarget, rectShield, v_shield(1).Fill, v_shield(2).Fill)

            Case Shield.FieldDivisions.Paly
                DrawShieldPaly(cnvsTarget, rectShield, v_shield(1).Fill, v_shield(2).Fill, v_shield.DivisionCount)

            Case Shield.FieldDivisions.Bendy
                DrawShieldBendy(cnvsTarget, rectShield, v_shield(1).Fill, v_shield(2).Fill, v_shield.DivisionCount)

        End Select

        ' Charges are drawn only in Transition mode or higher. -1 is passed as the parent.
        If m_iShieldMode >= utils.ShieldDesignMode.Transition Then
            ' *** only now draw the charges

            If v_shield.ChargeCount > 0 Then
                DrawCharges(cnvsTarget, v_shield, v_rectType, -1)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Draws charges in layers. Undeleted borders come first. Then, for each b from 0 to 10, it
    ''' draws any honourable ordinary whose type value equals b, followed by every other charge
    ''' whose position group has OnHonourableOrd equal to b. A charge on an ordinary is therefore
    ''' painted right after that ordinary and appears above it.
    ''' </summary>
    Private Sub DrawCharges(ByRef cnvsTarget As Canvas, ByVal v_shield As Shield, ByVal v_rectType As utils.RectTypes, ByVal v_iParent As Integer)
        Dim i As Integer
        Dim bCharged As Boolean

        ' *** Draw Borders
        For i = 0 To v_shield.ChargeCount - 1
            Dim c As Charge = v_shield.GetCharge(i)

            If c.IsBorder And Not (c.Deleted) Then DrawOrdinary(cnvsTarget, v_rectType, c, i, False)

        Next i

        ' *** Draw Honourable Ordinaries
        Dim iPosGroupIndex As Integer
        ' Eleven passes, b = 0 through 10. A group whose OnHonourableOrd falls outside this range
        ' is never drawn.
        Dim b As Integer = 0

        Do While b <= 10

            For i = 0 To v_shield.ChargeCount - 1
                Dim c As Charge = v_shield.GetCharge(i)

                If Not (c.Deleted) Then
                    If c.Type = Charge.ChargeType.HonourableOrdinary Then
                        If c.HonourableOrdinaryType = b Then
                            bCharged = Charged(v_shield, c.HonourableOrdinaryType)
                            DrawOrdinary(cnvsTarget, v_rectType, c, i, bCharged)
                        End If
                    End If
                End If

            Next i

            ' *** Draw Other Ordinaries and Charges

            For i = 0 To v_shield.ChargeCount - 1
                Dim c As Charge = v_shield.GetCharge(i)

                If Not (c.Deleted) Then
                    If Not (c.Type = Charge.ChargeType.HonourableOrdinary) Then

                        ' A charge whose position has no group (index -1) is skipped in every pass
                        ' and so never appears.
                        iPosGroupIndex = LocateChargePosItem(c.Position)

                        If Not (iPosGroupIndex = -1) Then

                            ' Example: a charge whose group has OnHonourableOrd equal to the
                            ' bend's enum value is drawn in the same pass as the bend, just after
                            ' it.
                            If m_oaChargePosGroups(iPosGroupIndex).OnHonourableOrd = b Then
                                DrawOrdinary(cnvsTarget, v_rectType, c, i, False)
                            End If
                        End If
                    End If
                End If

            Next i

            b += 1
        Loop

    End Sub

    ''' <summary>
    ''' Returns True when any undeleted sub-ordinary has a position group that lies on v_honour and
    ''' has IsOnParent set. DrawCharges passes the result to DrawOrdinary. Every charge is checked;
    ''' there is no early exit.
    ''' </summary>
    Public Function Charged(ByVal v_shield As Shield, ByVal v_honour As Charge.HonourableOrdinaries) As Boolean
        ' *** tell us if an honouorable Ordinary is charged by a subordinaries

        Charged = False
        If v_shield.ChargeCount > 0 Then
            For i = 0 To v_shield.ChargeCount - 1
                Dim c As Charge = v_shield.GetCharge(i)
                ' The two tests are joined with And, which does not short-circuit, so both are
                ' always evaluated.
                If Not (c.Deleted) And c.Type = Charge.ChargeType.SubOrdinary Then
                    Dim iPos As Integer = LocateChargePosItem(c.Position)

                    If Not (iPos = -1) Then
                        If m_oaChargePosGroups(iPos).OnHonourableOrd = v_honour And m_oaChargePosGroups(iPos).IsOnParent Then
                            Charged = True
                        End If
                    End If
                End If
            Next
        End If
    End Function

#End Region

#Region "selection"


    ' ************************************************************
    ' *** draw selected shield, fields or ordinaries
    ' ************************************************************

    Private Sub SetSelectPathStyle(ByRef r_p As Path)
        ' Dash pattern 2 on, 1 off. Dash lengths are multiples of the stroke thickness, so with a
        ' stroke of 5 this gives 10-pixel dashes and 5-pixel gaps.
        Dim c1 As New DoubleCollection

        c1.Add(2)
        c1.Add(1)

        r_p.StrokeThickness = m_SelectionStroke
        r_p.StrokeDashArray = c1
        r_p.Stroke = New SolidColorBrush(m_SelectionColour)

    End Sub

    ''' <summary>
    ''' Rebuilds the selection outline from m_selectedScreenItem. A charge shows the delete tool and
    ''' an outline shaped like the charge. A field area hides the delete tool and outlines the
    ''' selected part of the division.
    ''' </summary>
    Private Sub ShowSelection()
        Dim p As Path = New Path
        SetSelectPathStyle(p)

        SelectionArea.Children.Clear()

        Select Case m_selectedScreenItem.areaType

            Case utils.ScreenAreaTypes.Charge
                Dim oCharge As Charge = m_theShield.GetCharge(m_selectedScreenItem.itemNum)

                ShowDeleteShield()
                DeleteSelected.Visibility = Visibility.Visible

                Select Case oCharge.Type
                    Case Charge.ChargeType.SubOrdinary
                        Select Case oCharge.SubOrdinaryType
                            Case Charge.SubOrdinaries.Bordure
                                p.Data = DrawBordureSelection()
                                SelectionArea.Children.Add(p)

                            Case Charge.SubOrdinaries.Orle
                                p.Data = DrawOrleSelection()
                                SelectionArea.Children.Add(p)

                            ' Other sub-ordinaries go to DrawSubOrdSelection with their position.
                            ' No path is added to SelectionArea in this case.
                            Case Else
                                DrawSubOrdSelection(oCharge.SubOrdinaryType, utils.RectTypes.Field, oCharge.Position)

                        End Select

                    Case Charge.ChargeType.HonourableOrdinary
                        Select Case oCharge.HonourableOrdinaryType
                            Case Charge.HonourableOrdinaries.Chief
                                p.Data = DrawChiefSelection()

                            Case Charge.HonourableOrdinaries.Fess
                                p.Data = DrawFessSelection()

                            Case Charge.HonourableOrdinaries.Pale
                                p.Data = DrawPaleSelection()

                            Case Charge.HonourableOrdinaries.Cross
                                p.Data = DrawCrossSelection()

                            Case Charge.HonourableOrdinaries.Bend
                                p.Data = DrawBendSelection()

                            Case Charge.HonourableOrdinaries.BendSinister
                                p.Data = DrawBendSinisterSelection()

                            Case Charge.HonourableOrdinaries.Saltire
                                p.Data = DrawSaltireSelection()

                            Case Charge.HonourableOrdinaries.Cheveron
                                p.Data = DrawCheveronSelection()

                            Case Charge.HonourableOrdinaries.Quarter
                                p.Data = DrawQuarterSelection()

                            Case Charge.HonourableOrdinaries.Pile
                                p.Data = DrawPileSelection()

                        End Select

                        ' The path is added even when the ordinary type matched no case above, in
                        ' which case it has no Data.
                        SelectionArea.Children.Add(p)
                End Select

            Case utils.ScreenAreaTypes.DivisionOfField
                DeleteSelected.Visibility = Visibility.Collapsed

                Select Case m_theShield.DivisionOfField
                    ' These divisions have no single selectable part, so the whole shield is
                    ' outlined.
                    Case Shield.FieldDivisions.None, Shield.FieldDivisions.Bendy, Shield.FieldDivisions.Barry, Shield.FieldDivisions.Paly, Shield.FieldDivisions.Gyronny

                        p.Data = DrawWholeShieldSelection()

                    Case Shield.FieldDivisions.PerPale
                        p.Data = DrawPerPaleShieldSelection(m_selectedScreenItem.itemNum)

                    Case Shield.FieldDivisions.PerFess
                        p.Data = DrawPerFessShieldSelection(m_selectedScreenItem.itemNum)

                    Case Shield.FieldDivisions.PerBend
                        p.Data = DrawPerBendShieldSelection(m_selectedScreenItem.itemNum)

                    Case Shield.FieldDivisions.PerBendSinister
                        p.Data = DrawPerBendSinisterShieldSelection(m_selectedScreenItem.itemNum)

                    Case Shield.FieldDivisions.Quarterly
                        p.Data = DrawQuarterlySelection(m_selectedScreenItem.itemNum)

                    Case Shield.FieldDivisions.PerCheveron
                        p.Data = DrawPerCheveronSelection(m_selectedScreenItem.itemNum)

                    Case Shield.FieldDivisions.PerSaltire
                        p.Data = DrawPerSaltireSelection(m_selectedScreenItem.itemNum)

                End Select

                SelectionArea.Children.Add(p)

        End Select

        ' Opacity is reset to full before the fade storyboard restarts, so each new selection
        ' starts fully visible.
        SelectionArea.Opacity = 1.0

        ' ***************************************************************
        ' set it fading

        SelectionFade.Begin()

        ' Tinctures are refreshed last, so they reflect the selection just made.
        ShowTinctures()

    End Sub

    ''' <summary>
    ''' Click handler for selectable shapes. The clicked Rectangle or Path must carry a screenItem
    ''' in its Tag. Any other sender leaves the selection unchanged but still redraws it.
    ''' </summary>
    Private Sub SelectScreenItem(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' ******************************************
        ' user has selected an item on the screen
        ' ******************************************

        If TypeOf sender Is Rectangle Then
            Dim r As Rectangle = CType(sender, Rectangle)

            m_selectedScreenItem = CType(r.Tag, screenItem)

        ElseIf TypeOf sender Is Path Then
            Dim ptemp As Path = CType(sender, Path)

            m_selectedScreenItem = CType(ptemp.Tag, screenItem)
        End If

        ShowSelection()

    End Sub

    ''' <summary>
    ''' The same outline used by DrawSurround, returned as a geometry for the selection path.
    ''' </summary>
    Private Function DrawWholeShieldSelection() As PathGeometry
        Dim oClipPath As New clipPath
        Dim rectSurround As myRect = GetRect(utils.RectTypes.Field)

        AddShieldOutlinePath(oClipPath, rectSurround, True, False)

        DrawWholeShieldSelection = oClipPath.getPath
    End Function

    ''' <summary>
    ''' Outlines one pair of opposite triangles of a saltire. Area 1 runs from the top corners
    ''' toward the centre and down around the base point. Area 2 covers the left and right flanks.
    ''' Any other value yields an empty path.
    ''' </summary>
    Private Function DrawPerSaltireSelection(ByVal area As Integer) As PathGeometry
        Dim oClipPath As New clipPath
        Dim r As myRect = GetRect(utils.RectTypes.Field)

        Select Case area
            Case 1
                oClipPath.StartPoint(r.l, r.t, True)
                ' The centre is nudged 2 pixels sideways (area 1) or vertically (area 2), so the
                ' outline does not pinch to a single point where the saltire lines cross.
                oClipPath.addLineTo(r.l + r.w / 2 - 2, r.t + r.mid_h * 0.9)
                oClipPath.addLineTo(r.l + r.w * 0.13, r.t + r.h * 0.75)
                ' The arcs use radius 0.75 × width, the same radius that appears in the
                ' constructor's height formula.
                oClipPath.addArcTo(r.l + r.w / 2, r.t + r.h, r.w * 0.75)
                oClipPath.addArcTo(r.l + r.w * 0.87, r.t + r.h * 0.75, r.w * 0.75)
                oClipPath.addLineTo(r.l + r.w / 2 + 2, r.t + r.mid_h * 0.9)
                oClipPath.addLineTo(r.l + r.w, r.t)
            Case 2
                oClipPath.StartPoint(r.l, r.t, True)
                ' The straight flank stops half a width below the top, where the arc toward the
                ' lower flank point begins.
                oClipPath.addLineTo(r.l, r.t + r.w * 0.5)
                oClipPath.addArcTo(r.l + r.w * 0.13, r.t + r.h * 0.75, r.w * 0.75)
                oClipPath.addLineTo(r.l + r.w / 2, r.t + r.mid_h * 0.9 + 2)
                oClipPath.addLineTo(r.l + r.w * 0.87, r.t + r.h * 0.75)
                oClipPath.addArcTo(r.l + r.w, r.t + r.w * 0.5, r.w * 0.75)
                oClipPath.addLineTo(r.l + r.w, r.t)
                oClipPath.addLineTo(r.l + r.w / 2, r.t + r.mid_h * 0.9 - 2)
        End Select
        DrawPerSaltireSelection = oClipPath.getPath

    End Function


#End Region

End Class
