' Builds and edits a heraldic shield in a Silverlight user control: it draws random tinctures,
' divisions and ordinaries, reacts to buttons and the division-count slider, and pages through the
' division and ordinary popups. Every edit that changes the shield goes through m_theShield, then
' calls ChangeMade before DrawMainShield so the change is recorded before the redraw.
' LoadChargePosGroups fills the 1-based m_oaChargePosGroups array from ChargePos.Xml,
' LocateChargePosItem searches that array by key, and ChargePosToShieldPos turns a percentage
' position into shield coordinates. LoadNetworkData starts an asynchronous download whose result
' arrives in client_DownLoadCompleted.
Option Strict On
Option Explicit On

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Browser

Partial Public Class Page
    Inherits UserControl

    ''' <summary>
    ''' Controls declared WithEvents so that handlers can attach to their events; TinctureArea and
    ''' FurArea are shown together, and Chequy is shown in their place.
    ''' </summary>
    Friend WithEvents SelectionFade As System.Windows.Media.Animation.Storyboard
    Friend WithEvents designer1 As Grid
    Friend WithEvents LayoutRoot As Canvas
    Friend WithEvents Surround As Canvas
    Friend WithEvents ShieldArea As Canvas
    Friend WithEvents errortext As TextBlock
    Friend WithEvents ShieldEdge As Canvas
    Friend WithEvents SelectionArea As Canvas
    Friend WithEvents DeleteSelected As Canvas
    Friend WithEvents AddFieldDivision As Canvas
    Friend WithEvents AddOrdinary As Canvas
    Friend WithEvents loadwarning0 As Canvas
    Friend WithEvents loadwarning1 As Canvas
    Friend WithEvents TinctureGrid As Grid
    Friend WithEvents TinctureSelect As Button
    Friend WithEvents TinctureArea As Canvas
    Friend WithEvents FurArea As Canvas
    Friend WithEvents MoreTincts As Button
    Friend WithEvents Chequy As Canvas
    Friend WithEvents TinctureArea2 As Canvas
    Friend WithEvents DivCountArea As Canvas
    ''' <summary>
    ''' Slider whose rounded value sets the division count for barry, paly and bendy fields;
    ''' DivCount shows the resulting count.
    ''' </summary>
    Friend WithEvents sldDivCount As Slider
    Friend WithEvents DivCount As TextBlock
    Friend WithEvents DivLineGrid As Grid
    Friend WithEvents DivisionLineSelect As Button
    Friend WithEvents DivisionLinesArea As Canvas
    Friend WithEvents OptionsSelection As Grid
    Friend WithEvents OptionsSelect As Button
    Friend WithEvents SaveChanges As Button
    Friend WithEvents ClearShield As Button
    Friend WithEvents RandomShield As Button
    Friend WithEvents Popup1 As Canvas
    Friend WithEvents PopupTitle As TextBlock
    Friend WithEvents IconArea As Canvas
    Friend WithEvents PopupItemDetails As TextBlock
    Friend WithEvents RHOptionArea As Canvas
    Friend WithEvents ChargeOptions As Canvas

#Region "Random Values"
    ''' <summary>
    ''' Returns True with a chance of one in v_iOdds, since Rnd() lies in [0,1) and the drawn
    ''' integer runs from 1 to v_iOdds; for example, 8 gives True one time in eight. The result of
    ''' an odds value of 1 is always True.
    ''' </summary>
    Private Function RandomIgnoreItem(ByVal v_iOdds As Integer) As Boolean

        Dim iMin As Integer = 1
        Dim iMax As Integer = v_iOdds

        If CInt(Math.Floor((iMax - iMin + 1) * Rnd())) + iMin = 1 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Draws an integer from 1 to 10 and casts it to the enum, so the value 0 is never returned.
    ''' </summary>
    Private Function RandomHonourableOrdinary() As Charge.HonourableOrdinaries

        Dim iMin As Integer = 1
        Dim iMax As Integer = 10
        Return CType(CInt(Math.Floor((iMax - iMin + 1) * Rnd())) + iMin, Charge.HonourableOrdinaries)

    End Function

    ''' <summary>
    ''' Draws a tincture index from 0 to 12 inclusive; the width of the range is iMax - iMin + 1 =
    ''' 13.
    ''' </summary>
    Private Function RandomTincture() As Integer

        Dim iMin As Integer = 0
        Dim iMax As Integer = 12

        Return CInt(Math.Floor((iMax - iMin + 1) * Rnd())) + iMin

    End Function

    ''' <summary>
    ''' Returns a tincture index different from v_t1 by redrawing until the values differ.
    ''' </summary>
    Private Function RandomTincture(ByVal v_t1 As Integer) As Integer

        Dim t2 As Integer = RandomTincture()
        Dim bFound As Boolean = True
        Dim iCount As Integer = 0

        ' The loop ends only once bFound is False and at least ten passes have run. After a
        ' differing value is found, the remaining passes only count.
        Do While bFound Or iCount < 10
            If v_t1 <> t2 Then
                bFound = False
            Else
                t2 = RandomTincture()
            End If
            iCount = iCount + 1
        Loop

        If bFound Then
            If v_t1 = 15 Then
                t2 = 0
            Else
                t2 = v_t1 + 1
            End If
        End If

        Return t2

    End Function

    ''' <summary>
    ''' Same as the one-argument overload, but the result must differ from both v_t1 and v_t2, so a
    ''' charge can contrast with both halves of the field.
    ''' </summary>
    Private Function RandomTincture(ByVal v_t1 As Integer, v_t2 As Integer) As Integer

        Dim t3 As Integer = RandomTincture()
        Dim bFound As Boolean = True
        Dim iCount As Integer = 0

        Do While bFound Or iCount < 10
            If (t3 <> v_t1) And (t3 <> v_t2) Then
                bFound = False
            Else
                t3 = RandomTincture()
            End If
            iCount = iCount + 1
        Loop

        If bFound Then
            If v_t1 = 15 Then
                t3 = 0
            Else
                t3 = v_t1 + 1
            End If
        End If

        Return t3

    End Function

    ''' <summary>
    ''' Draws a value from 0 to 7 and casts it to Shield.FieldDivisions, so only the first eight
    ''' values of that enum can come out.
    ''' </summary>
    Private Function RandomDivisionOfField() As Shield.FieldDivisions

        Dim iMin As Integer = 0
        Dim iMax As Integer = 7
        Return CType(CInt(Math.Floor((iMax - iMin + 1) * Rnd())) + iMin, Shield.FieldDivisions)

    End Function

#End Region

#Region "Event Handling"

    ''' <summary>
    ''' Randomises the shield. The first field tincture is always set. In Transition and DivOfField
    ''' modes it also picks a division and a second tincture, and in Transition mode it usually adds
    ''' an ordinary. Any other mode changes only the first field tincture.
    ''' </summary>
    Private Sub RandomShield_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

        Dim FieldTincture1 As Integer = RandomTincture()
        ' The second field tincture is drawn so that it differs from the first, which keeps the
        ' two halves of a divided field distinct.
        Dim FieldTincture2 As Integer = RandomTincture(FieldTincture1)
        Dim honOrdIndex As Integer
        Dim honOrd As Charge.HonourableOrdinaries

        m_theShield(1).SetFillType(ChargeFill.FillTypes.Tincture, CType(FieldTincture1, ChargeFill.BaseTinctures), ChargeFill.BaseTinctures.Sable)

        Select Case m_iShieldMode
            Case utils.ShieldDesignMode.Transition, utils.ShieldDesignMode.DivOfField

                m_theShield.DivisionOfField = RandomDivisionOfField()
                m_theShield(2).SetFillType(ChargeFill.FillTypes.Tincture, CType(FieldTincture2, ChargeFill.BaseTinctures), ChargeFill.BaseTinctures.Sable)

                If m_iShieldMode = utils.ShieldDesignMode.Transition Then
                    ' There is a one-in-eight chance of leaving the existing charges alone, so the
                    ' field is shown with no new ordinary.
                    If RandomIgnoreItem(8) = True Then

                    Else
                        honOrd = RandomHonourableOrdinary()
                        ' Existing charges are cleared first so that the new ordinary is the only
                        ' charge. Its index, returned by AddHonourableOrdinary, is used to set its
                        ' tincture.
                        m_theShield.ClearCharges()
                        honOrdIndex = m_theShield.AddHonourableOrdinary(honOrd, -1)
                        ' The ordinary's tincture is drawn so that it differs from both field
                        ' tinctures.
                        m_theShield.GetCharge(honOrdIndex).Fill1.TinctureValue1 = CType(RandomTincture(FieldTincture1, FieldTincture2), ChargeFill.BaseTinctures)
                    End If
                End If

        End Select

        ' Selects field item 1 before the redraw so that ShowSelection highlights the division of
        ' the field.
        m_selectedScreenItem.areaType = utils.ScreenAreaTypes.DivisionOfField
        m_selectedScreenItem.itemNum = 1
        ChangeMade()
        DrawMainShield()
        ShowSelection()

    End Sub

    Private Sub ShowTinctureOptions(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

        Me.Chequy.Visibility = Windows.Visibility.Collapsed
        Me.TinctureArea.Visibility = Windows.Visibility.Visible
        Me.FurArea.Visibility = Windows.Visibility.Visible

    End Sub

    Private Sub ShowChequyOptions(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

        Me.TinctureArea.Visibility = Windows.Visibility.Collapsed
        Me.FurArea.Visibility = Windows.Visibility.Collapsed
        Me.Chequy.Visibility = Windows.Visibility.Visible

    End Sub

    ''' <summary>
    ''' The sender's Tag holds the target page number. Val reads its leading digits, so a Tag of "2"
    ''' gives page 2, and an empty or non-numeric Tag gives 0.
    ''' </summary>
    Private Sub ChangeChargeOptions(sender As Object, e As System.Windows.RoutedEventArgs)

        Dim canv As Canvas = CType(sender, Canvas)
        Dim sTag As String = CStr(canv.Tag)

        m_iChargesPageNumber = CInt(Val(sTag))
        ShowPopupOrdinaries()

    End Sub

    ''' <summary>
    ''' Moves to the next page of the open popup. Division pages toggle between 0 and 1. Charge
    ''' pages cycle 0, 1, 2, 0, but in Party mode page 1 goes back to 0, so page 2 is never reached.
    ''' A page number outside these cases stays unchanged, but the popup is still redrawn.
    ''' </summary>
    Private Sub MoreOrdinaries_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

        Select Case m_iPopupPageID
            Case 0
                Select Case m_iDivFieldsPageNumber
                    Case 0
                        m_iDivFieldsPageNumber = 1
                    Case 1
                        m_iDivFieldsPageNumber = 0
                End Select
                ShowPopupDivOfField()
            Case 1
                Select Case m_iChargesPageNumber
                    Case 0
                        m_iChargesPageNumber = 1
                    Case 1
                        If m_iShieldMode = utils.ShieldDesignMode.Party Then
                            m_iChargesPageNumber = 0
                        Else
                            m_iChargesPageNumber = 2
                        End If
                    Case 2
                        m_iChargesPageNumber = 0
                End Select
                ShowPopupOrdinaries()
        End Select

    End Sub

    Private Sub Slider_ValueChanged(sender As System.Object, e As System.Windows.RoutedEventArgs)

    End Sub

    Private Sub sldDivCount_ValueChanged(sender As System.Object, e As Windows.RoutedPropertyChangedEventArgs(Of System.Double))

        ' Slider events that fire before m_bInitialised is set are ignored, so the shield is not
        ' changed while the page loads.
        If m_bInitialised Then
            Dim sld As Slider = CType(sender, Slider)
            Dim dSliderVal As Double = Math.Round(sld.Value)
            ' Every selection other than barry, paly or bendy resets the count to 6.
            Dim iNewValue As Integer = 6

            Select Case m_selectedScreenItem.areaType
                Case utils.ScreenAreaTypes.DivisionOfField
                    Select Case m_theShield.DivisionOfField
                        Case Shield.FieldDivisions.Barry, Shield.FieldDivisions.Paly, Shield.FieldDivisions.Bendy
                            ' Each slider step adds two divisions, starting from 6: a slider value
                            ' of 1 gives 6, 2 gives 8 and 3 gives 10.
                            iNewValue = 6 + ((CInt(dSliderVal) - 1) * 2)
                    End Select

            End Select

            ' The count is written and the shield redrawn only when the value actually changes.
            ' The label below is updated either way.
            If Not iNewValue = m_theShield.DivisionCount Then

                m_theShield.DivisionCount = iNewValue
                ChangeMade()
                DrawMainShield()

            End If

            Me.DivCount.Text = CStr(iNewValue)

        End If

    End Sub

#End Region

#Region "Charges"

    ''' <summary>
    ''' Linear search from index 1, because slot 0 of m_oaChargePosGroups holds no group. Returns
    ''' the index of the first group whose Key equals v_iKey, or -1 when none matches.
    ''' </summary>
    Private Function LocateChargePosItem(ByVal v_iKey As Integer) As Integer

        Dim result As Integer = -1

        For i As Integer = 1 To UBound(m_oaChargePosGroups)

            If m_oaChargePosGroups(i).Key = v_iKey Then
                result = i
                Exit For
            End If

        Next i

        Return result

    End Function

    Private Sub LoadChargePosGroups()

        ' Resets the array to the single empty slot 0, so the groups loaded from the file start at
        ' index 1 and reloading does not append to old data.
        ReDim m_oaChargePosGroups(0)

        Dim iCount As Integer = 0
        Dim xmlDoc As XDocument
        Using xmlreader = Xml.XmlReader.Create("ChargePos.Xml")
            xmlDoc = XDocument.Load(xmlreader, LoadOptions.None)
        End Using

        ' Each child element of the root ChargePosGroup becomes one group, and the array grows by
        ' one slot per child through ReDim Preserve.
        For Each groupItem As XElement In xmlDoc.Element("ChargePosGroup").Elements()

            Dim Parent As String

            iCount = iCount + 1

            ReDim Preserve m_oaChargePosGroups(iCount)
            m_oaChargePosGroups(iCount) = New ChargePosGroup()

            ' The key attribute is required: an explicit conversion of a missing XAttribute to
            ' Integer throws, which aborts the load.
            m_oaChargePosGroups(iCount).Key = CType(groupItem.Attribute("key"), Integer)

            ' IsSemy is set by the mere presence of the attribute, whatever its value. By
            ' contrast, onparent counts only when its value is exactly "true".
            If Not groupItem.Attribute("semy") Is Nothing Then
                m_oaChargePosGroups(iCount).IsSemy = True
            End If

            If Not groupItem.Attribute("dotsize") Is Nothing Then
                m_oaChargePosGroups(iCount).DotSize = CType(groupItem.Attribute("dotsize"), Integer)
            End If

            If Not groupItem.Attribute("blaz") Is Nothing Then
                m_oaChargePosGroups(iCount).Blazon = CType(groupItem.Attribute("blaz"), String)
            End If

            If Not groupItem.Attribute("onparent") Is Nothing Then
                If CType(groupItem.Attribute("onparent"), String) = "true" Then
                    m_oaChargePosGroups(iCount).IsOnParent = True
                End If
            End If

            ' The parent name sets either OnHonourableOrd, for an ordinary such as "chief", or
            ' FieldDivision, for a partition such as "perfess". An unrecognised name sets neither;
            ' only a missing parent sets None explicitly.
            If Not groupItem.Attribute("parent") Is Nothing Then

                Parent = CType(groupItem.Attribute("parent"), String)

                If Parent = "chief" Then
                    m_oaChargePosGroups(iCount).OnHonourableOrd = Charge.HonourableOrdinaries.Chief
                ElseIf Parent = "fess" Then
                    m_oaChargePosGroups(iCount).OnHonourableOrd = Charge.HonourableOrdinaries.Fess
                ElseIf Parent = "pale" Then
                    m_oaChargePosGroups(iCount).OnHonourableOrd = Charge.HonourableOrdinaries.Pale
                ElseIf Parent = "bend" Then
                    m_oaChargePosGroups(iCount).OnHonourableOrd = Charge.HonourableOrdinaries.Bend
                ElseIf Parent = "bendsin" Then
                    m_oaChargePosGroups(iCount).OnHonourableOrd = Charge.HonourableOrdinaries.BendSinister
                ElseIf Parent = "cross" Then
                    m_oaChargePosGroups(iCount).OnHonourableOrd = Charge.HonourableOrdinaries.Cross
                ElseIf Parent = "chevron" Then
                    m_oaChargePosGroups(iCount).OnHonourableOrd = Charge.HonourableOrdinaries.Cheveron
                ElseIf Parent = "perfess" Then
                    m_oaChargePosGroups(iCount).FieldDivision = Shield.FieldDivisions.PerFess
                ElseIf Parent = "perpale" Then
                    m_oaChargePosGroups(iCount).FieldDivision = Shield.FieldDivisions.PerPale
                ElseIf Parent = "perbend" Then
                    m_oaChargePosGroups(iCount).FieldDivision = Shield.FieldDivisions.PerBend
                ElseIf Parent = "perbendsin" Then
                    m_oaChargePosGroups(iCount).FieldDivision = Shield.FieldDivisions.PerBendSinister
                ElseIf Parent = "perquart" Then
                    m_oaChargePosGroups(iCount).FieldDivision = Shield.FieldDivisions.Quarterly
                ElseIf Parent = "persaltire" Then
                    m_oaChargePosGroups(iCount).FieldDivision = Shield.FieldDivisions.PerSaltire
                End If
            Else
                m_oaChargePosGroups(iCount).OnHonourableOrd = Charge.HonourableOrdinaries.None
            End If

            ' Every pos element must carry x, y, xscale, yscale and rot, since converting a
            ' missing attribute to Double throws. The rotation is rounded to an Integer by CInt.
            For Each posItem As XElement In groupItem.Elements("pos")
                Dim x As Double
                Dim y As Double
                Dim xs As Double
                Dim ys As Double
                Dim r As Double

                x = CType(posItem.Attribute("x"), Double)
                y = CType(posItem.Attribute("y"), Double)
                xs = CType(posItem.Attribute("xscale"), Double)
                ys = CType(posItem.Attribute("yscale"), Double)
                r = CType(posItem.Attribute("rot"), Double)

                m_oaChargePosGroups(iCount).AddPosition(x, y, xs, ys, CInt(r))

            Next posItem

        Next groupItem

    End Sub

    ''' <summary>
    ''' Non-negative coordinates are percentages of the rectangle: X = 25 with w = 200 gives 50. A Y
    ''' of -1 maps to mid_h; any other negative coordinate leaves that axis at 0.
    ''' </summary>
    Private Function ChargePosToShieldPos(ByVal v_pos As Point, v_rect As myRect) As Point

        Dim pos As New Point

        If v_pos.X < 0 Then
            If v_pos.X = -1 Then
                ' on X centre
            End If
        Else
            pos.X = v_rect.w * v_pos.X / 100
        End If
        If v_pos.Y < 0 Then
            If v_pos.Y = -1 Then
                pos.Y = v_rect.mid_h
            End If
        Else
            pos.Y = v_rect.h * v_pos.Y / 100
        End If

        Return pos

    End Function

#End Region

    ''' <summary>
    ''' Hides the second popup and clears the screen-disabled flag so that the other options respond
    ''' again.
    ''' </summary>
    Private Sub ClosePopup2_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)


        Popup2.Visibility = Windows.Visibility.Collapsed
        EnableAllOptions()

    End Sub

    ''' <summary>
    ''' Empties the shield, then follows the usual ChangeMade and DrawMainShield order so that the
    ''' cleared state is recorded and shown.
    ''' </summary>
    Private Sub ClearShield_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

        m_theShield.Clear()
        ChangeMade()
        DrawMainShield()

    End Sub

#Region "Net Stuff"

    ''' <summary>
    ''' Only sets m_bScreenDisabled. Controls are not disabled here; any code that reads the flag
    ''' decides what to ignore.
    ''' </summary>
    Private Sub DisableAllOptions()
        m_bScreenDisabled = True

    End Sub

    Private Sub EnableAllOptions()
        m_bScreenDisabled = False

    End Sub

    ''' <summary>
    ''' Reading e.Result throws when the download failed or was cancelled, and that exception is
    ''' caught here, so a failed download has no visible effect.
    ''' </summary>
    Private Sub client_DownLoadCompleted(ByVal sender As Object, ByVal e As System.Net.DownloadStringCompletedEventArgs)

        Try
            Dim results As String = e.Result

            If Not results = "" Then
            Else
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub LoadNetworkData()

        ' The handler is attached before DownloadStringAsync starts, so completion is always
        ' delivered to client_DownLoadCompleted. A malformed m_sSHIELDDATA makes the Uri
        ' constructor throw, the exception is caught, and no download starts.
        Dim client As New System.Net.WebClient

        Try
            Dim uri = New Uri(m_sSHIELDDATA)

            AddHandler client.DownloadStringCompleted, AddressOf client_DownLoadCompleted
            client.DownloadStringAsync(uri)

        Catch ex As Exception
        End Try

    End Sub
#End Region


End Class
