''' <summary>
''' Collects the placements of a group of charges together with settings such as name, key, blazon
''' text, dot size, field division and whether it sits on a parent or an honourable ordinary.
''' AddPosition appends a placement and the default indexer reads it back, using indices 1 to Count.
''' The other properties are stored values with no checks between them.
''' </summary>
Public Class ChargePosGroup
    Private GroupName As String = ""
    Private GroupKey As Integer = -1
    ''' <summary>
    ''' Element 0 is never filled and stays Nothing, so the array always holds Count + 1 slots.
    ''' </summary>
    Private Positions(0) As ChargePos
    Private NumPositions As Integer = 0
    Private SizeOfDot As Integer = 1
    Private ParentHonourableOrd As Charge.HonourableOrdinaries = Charge.HonourableOrdinaries.None
    Private Semy As Boolean = False
    Private BlazonText As String = "%c"
    Private FieldDiv As Shield.FieldDivisions = Shield.FieldDivisions.None
    Private OnParent As Boolean = False

    Public Property Blazon() As String
        Get
            Return BlazonText
        End Get
        Set(ByVal value As String)
            BlazonText = value
        End Set
    End Property

    Public Property IsOnParent() As Boolean
        Get
            Return OnParent
        End Get
        Set(ByVal value As Boolean)
            OnParent = value
        End Set
    End Property

    Public Property FieldDivision() As Shield.FieldDivisions
        Get
            Return FieldDiv
        End Get
        Set(ByVal value As Shield.FieldDivisions)
            FieldDiv = value
        End Set
    End Property

    Public Property IsSemy() As Boolean
        Get
            Return Semy
        End Get
        Set(ByVal value As Boolean)
            Semy = value
        End Set
    End Property

    Public Property DotSize() As Integer
        Get
            Return SizeOfDot
        End Get
        Set(ByVal value As Integer)
            SizeOfDot = value
        End Set
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return NumPositions
        End Get
    End Property

    Public Property Key() As Integer
        Get
            Return GroupKey
        End Get
        Set(ByVal value As Integer)
            GroupKey = value
        End Set
    End Property

    Public Property OnHonourableOrd() As Charge.HonourableOrdinaries
        Get
            Return ParentHonourableOrd
        End Get
        Set(ByVal value As Charge.HonourableOrdinaries)
            ParentHonourableOrd = value
        End Set
    End Property


    Public Property Name() As String
        Get
            Return GroupName
        End Get
        Set(ByVal value As String)
            GroupName = value
        End Set
    End Property

    Public Sub AddPosition(ByVal x As Double, ByVal y As Double, ByVal scaleX As Double, ByVal scaleY As Double, ByVal rot As Integer)
        ' The counter is raised before resizing, so the first placement goes to index 1 and the
        ' second to index 2. ReDim Preserve copies the whole array on every call.
        NumPositions += 1
        ReDim Preserve Positions(0 To NumPositions)
        Positions(NumPositions) = New ChargePos
        Positions(NumPositions).PosX = x
        Positions(NumPositions).PosY = y
        Positions(NumPositions).ScaleX = scaleX
        Positions(NumPositions).ScaleY = scaleY
        ' The Integer rotation is widened to Double and rounded back to Integer inside ChargePos,
        ' so it is stored unchanged.
        Positions(NumPositions).Rotation = rot
    End Sub

    ''' <summary>
    ''' Reads the array directly. Indices 1 to Count return placements, 0 returns Nothing, and an
    ''' index below 0 or above Count throws IndexOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property posItem(ByVal ItemNum As Integer) As ChargePos
        Get
            Return Positions(ItemNum)
        End Get
    End Property

End Class
