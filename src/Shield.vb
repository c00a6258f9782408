''' <summary>
''' Holds a heraldic shield's state: a division of the field with its line type, three field
''' tinctures and a growable array of charges. Charges are appended with a zOrder one above the
''' highest already given to their parent. Single charges are never removed from the array; they are
''' flagged Deleted, and the lookup functions skip flagged ones. MoveChargeBehind relies on
''' FindPrevZOrderCharge to pick the charge to swap with, and Clear or ClearCharges reset the array
''' to its empty state.
''' </summary>
Public Class Shield

    Private _DivisionOfFieldType As FieldDivisions
    Private _Field1 As Field
    Private _Field2 As Field
    Private _Field3 As Field

    Private _FieldLineType As LineTypes
    ''' <summary>
    ''' The array always keeps one empty slot at its upper bound. It starts as one Nothing element,
    ''' and each add fills that slot and appends a new one, so entries sit at 0 to UBound-1.
    ''' </summary>
    Private _Charges() As Charge
    ''' <summary>
    ''' Holds whatever the DivisionCount property sets; Clear does not reset it.
    ''' </summary>
    Private _iDivisionCount As Integer

    Public Enum FieldDivisions
        None
        PerPale
        PerFess
        Quarterly
        PerBend
        PerBendSinister
        PerSaltire
        PerCheveron
        PerPall
        Barry
        Gyronny
        Paly
        Bendy
        BendySinister
    End Enum

    Public Enum LineTypes
        None
        Embattled
        Angled
        Bevilled
        Dovetailed
        Indented
        Invected
        Engrailed
        Ragully
    End Enum
#Region "Shield Setup Functions"
    Public Sub New()
        Clear()              'set default values
        ReDim _Charges(0)
    End Sub

    ''' <summary>
    ''' Resets division and line type to None and replaces the three fields with new ones tinted
    ''' Azure, Purpure and Argent, each with Sable as second tincture, then drops all charges.
    ''' </summary>
    Public Sub Clear()
        _DivisionOfFieldType = FieldDivisions.None
        _FieldLineType = LineTypes.None

        _Field1 = New Field
        _Field1.SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Azure, ChargeFill.BaseTinctures.Sable)

        _Field2 = New Field
        _Field2.SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Purpure, ChargeFill.BaseTinctures.Sable)

        _Field3 = New Field
        _Field3.SetFillType(ChargeFill.FillTypes.Tincture, ChargeFill.BaseTinctures.Argent, ChargeFill.BaseTinctures.Sable)

        ReDim _Charges(0)  'set default values
    End Sub

#End Region

#Region "Get Shield Values"

    ''' <summary>
    ''' Counts every filled slot, deleted charges included, because it is the upper bound of an
    ''' array whose last slot is the empty spare; after two adds the array is 0..2 and this returns
    ''' 2.
    ''' </summary>
    Public ReadOnly Property ChargeCount As Integer
        Get
            Return (UBound(_Charges))
        End Get
    End Property

    ''' <summary>
    ''' An index equal to ChargeCount returns the empty spare slot, which is Nothing, as does any
    ''' larger index.
    ''' </summary>
    Public Function GetCharge(ByVal index As Integer) As Charge
        If index <= UBound(_Charges) Then
            Return _Charges(index)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Swaps zOrder with the nearest lower live charge of the same parent, so the charge moves back
    ''' one step. A charge at zOrder 0, or with no live charge below it, is left as is.
    ''' </summary>
    Public Sub MoveChargeBehind(ByVal chargeIndex As Integer)
        Dim currZorder As Integer

        ' Saved first because the swap overwrites this charge's zOrder before the other charge
        ' receives the old value.
        currZorder = Me.GetCharge(chargeIndex).zOrder
        If Me.GetCharge(chargeIndex).zOrder > 0 Then
            Dim iNewChargeIndex As Integer
            If Me.FindPrevZOrderCharge(Me.GetCharge(chargeIndex).Parent, Me.GetCharge(chargeIndex).zOrder, iNewChargeIndex) Then
                Me.GetCharge(chargeIndex).zOrder = Me.GetCharge(iNewChargeIndex).zOrder
                Me.GetCharge(iNewChargeIndex).zOrder = currZorder
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the live charge of this parent with the highest zOrder below currZOrder. Returns False
    ''' with chargeFound set to -1 when there is none.
    ''' </summary>
    Public Function FindPrevZOrderCharge(ByVal parent As Integer, ByVal currZOrder As Integer, ByRef chargeFound As Integer) As Boolean
        Dim i As Integer
        Dim chargeZOrder As Integer
        Dim success As Boolean

        success = False
        chargeZOrder = -1
        chargeFound = -1

        ' Stops at ChargeCount - 1 so the empty spare slot is never read.
        For i = 0 To Me.ChargeCount - 1
            Dim currCharge As Charge = Me.GetCharge(i)
            ' With live charges of the parent at zOrders 0, 2 and 5 and currZOrder 5, the -1 floor
            ' admits 0, then 2 replaces it, and 5 fails the below test, so the zOrder 2 charge is
            ' returned. Negative zOrders never pass the floor.
            If Not currCharge.Deleted And currCharge.Parent = parent And currCharge.zOrder < currZOrder And currCharge.zOrder > chargeZOrder Then
                chargeZOrder = currCharge.zOrder
                chargeFound = i
                success = True
            End If
        Next
        Return success
    End Function

    ''' <summary>
    ''' Finds the live charge of this parent with the lowest zOrder above currZOrder. A zOrder of
    ''' 9999 or more is never found.
    ''' </summary>
    Public Function FindNextZOrderCharge(ByVal parent As Integer, ByVal currZOrder As Integer, ByRef chargeFound As Integer) As Boolean
        Dim i As Integer
        Dim chargeZOrder As Integer
        Dim success As Boolean

        success = False
        chargeZOrder = 9999
        chargeFound = -1

        For i = 0 To Me.ChargeCount - 1
            Dim currCharge As Charge = Me.GetCharge(i)
            ' With zOrders 0, 2 and 5 and currZOrder 0, 2 replaces the 9999 ceiling and 5 is then
            ' not lower, so the zOrder 2 charge is returned.
            If Not currCharge.Deleted And currCharge.Parent = parent And currCharge.zOrder > currZOrder And currCharge.zOrder < chargeZOrder Then
                chargeZOrder = currCharge.zOrder
                chargeFound = i
                success = True
            End If
        Next
        Return success
    End Function

    ''' <summary>
    ''' Scans live honourable ordinaries in array order and stops at the first of the given type;
    ''' with no charges the result stays False.
    ''' </summary>
    Public Function ContainsHonouableOrd(ByVal honourableOrdType As Charge.HonourableOrdinaries)
        Dim i As Integer
        Dim result As Boolean = False
        If ChargeCount > 0 Then
            For i = 0 To ChargeCount - 1
                If Not _Charges(i).Deleted And _Charges(i).Type = Charge.ChargeType.HonourableOrdinary Then
                    If _Charges(i).HonourableOrdinaryType = honourableOrdType And Not _Charges(i).Deleted Then
                        result = True
                        Exit For
                    End If
                End If
            Next
        End If
        Return result
    End Function


    ''' <summary>
    ''' Returns the type of the first live honourable ordinary in array order, or None. With
    ''' ignoreChief set, chiefs are passed over, so a chief followed by a pale yields Pale.
    ''' </summary>
    Public Function GetHonourableOrd(ByVal ignoreChief As Boolean) As Charge.HonourableOrdinaries
        Dim i As Integer
        Dim result As Charge.HonourableOrdinaries = Charge.HonourableOrdinaries.None

        If ChargeCount > 0 Then
            For i = 0 To ChargeCount - 1
                If Not _Charges(i).Deleted And _Charges(i).Type = Charge.ChargeType.HonourableOrdinary Then
                    If Not ignoreChief Or _Charges(i).HonourableOrdinaryType <> Charge.HonourableOrdinaries.Chief Then
                        result = _Charges(i).HonourableOrdinaryType
                        Exit For
                    End If
                End If
            Next
        End If
        Return result
    End Function

    Public Property FieldLineType As LineTypes
        Get
            Return _FieldLineType
        End Get
        Set(ByVal value As LineTypes)
            _FieldLineType = value
        End Set
    End Property

    Public Property DivisionCount As Integer
        Get
            Return _iDivisionCount
        End Get
        Set(ByVal value As Integer)
            _iDivisionCount = value
        End Set
    End Property

    ''' <summary>
    ''' Default indexer with 1-based slots: 1, 2 and 3 map to the three fields and any other index
    ''' gives Nothing.
    ''' </summary>
    Default Public ReadOnly Property GetField(ByVal index As Integer) As Field
        Get
            Select Case index
                Case 1
                    Return _Field1
                Case 2
                    Return _Field2
                Case 3
                    Return _Field3
            End Select
            Return Nothing
        End Get
    End Property
    Public Property DivisionOfField As FieldDivisions
        Get
            Return _DivisionOfFieldType
        End Get
        Set(ByVal value As FieldDivisions)
            _DivisionOfFieldType = value
        End Set
    End Property

#End Region

#Region "Set Shield Values"
    ''' <summary>
    ''' Leaves only the empty spare slot, so ChargeCount becomes 0 and the next zOrder for every
    ''' parent starts again at 0.
    ''' </summary>
    Public Sub ClearCharges()
        ReDim _Charges(0)
    End Sub


    Public Function AddHonourableOrdinary(ByVal honourableOrdType As Charge.HonourableOrdinaries, ByVal parent As Integer) As Integer
        Dim iIndex As Integer = ChargeCount
        ' Computed before the array grows. The new charge takes the old spare slot and ReDim
        ' Preserve appends a fresh spare, so on an empty shield the index is 0 and ChargeCount
        ' becomes 1.
        Dim iZOrder As Integer = GetNextZOrder(parent)
        ReDim Preserve _Charges(0 To iIndex + 1)

        _Charges(iIndex) = New Charge
        _Charges(iIndex).Type = Charge.ChargeType.HonourableOrdinary
        _Charges(iIndex).HonourableOrdinaryType = honourableOrdType
        _Charges(iIndex).Parent = parent
        _Charges(iIndex).zOrder = iZOrder
        Return iIndex
    End Function

    Public Function AddSubOrdinary(ByVal subOrdType As Charge.SubOrdinaries, ByVal shieldPos As Integer, ByVal parent As Integer, Optional ByVal baseTincture As ChargeFill.BaseTinctures = ChargeFill.BaseTinctures.Argent) As Integer
        Dim iIndex As Integer
        Dim iZOrder As Integer
        Dim i As Integer

        ' A bordure or orle flags every existing charge whose IsBorder is set as deleted, whatever
        ' its parent. Flagged charges still count in GetNextZOrder, so the new one lands above
        ' them.
        If subOrdType = Charge.SubOrdinaries.Bordure Or subOrdType = Charge.SubOrdinaries.Orle Then
            If Me.ChargeCount > 0 Then
                For i = 0 To Me.ChargeCount - 1
                    If _Charges(i).IsBorder Then
                        _Charges(i).Deleted = True
                    End If
                Next
            End If
        End If


        iIndex = ChargeCount
        iZOrder = GetNextZOrder(parent)
        ReDim Preserve _Charges(0 To iIndex + 1)

        _Charges(iIndex) = New Charge
        _Charges(iIndex).Type = Charge.ChargeType.SubOrdinary
        _Charges(iIndex).SubOrdinaryType = subOrdType
        _Charges(iIndex).Parent = parent
        _Charges(iIndex).zOrder = iZOrder
        _Charges(iIndex).Position = shieldPos
        ' Only the first tincture of Fill1 is set; the optional argument defaults to Argent.
        _Charges(iIndex).Fill1.TinctureValue1 = baseTincture
        Return iIndex
    End Function

    ''' <summary>
    ''' Deleted charges are not skipped, so the result is one above the highest zOrder any charge of
    ''' this parent holds: zOrders 0, 1 and a deleted 2 give 3, and a parent with no charges gets 0.
    ''' </summary>
    Private Function GetNextZOrder(ByVal parent As Integer) As Integer
        Dim iLastZOrder As Integer = -1
        Dim i As Integer

        If ChargeCount > 0 Then
            For i = 0 To ChargeCount - 1
                If _Charges(i).Parent = parent And _Charges(i).zOrder > iLastZOrder Then
                    iLastZOrder = _Charges(i).zOrder
                End If
            Next
        End If
        Return iLastZOrder + 1
    End Function
#End Region

End Class
