''' <summary>
''' Charge holds one heraldic charge: its kind, which honourable ordinary or subordinary it is, two
''' fills, a deleted flag and four integers (parent, z-order, position, diminutive) that are stored
''' without checks. Type decides which of the two kind fields the naming methods read, and the other
''' field is ignored there. GetChargeName and GetChargeNamePlural turn the kind into blazon wording.
''' For a roundel, the word comes from the first fill's tincture through RoundelName and
''' RoundelNamePlural. A SimpleCharge has no wording in either naming method, so both return an
''' empty string for it.
''' </summary>
Public Class Charge

    ''' <summary>
    ''' Values start at 1. Only SubOrdinary and HonourableOrdinary are given names by GetChargeName
    ''' and GetChargeNamePlural.
    ''' </summary>
    Public Enum ChargeType
        HonourableOrdinary = 1
        SubOrdinary = 2
        SimpleCharge = 3 'ie fleur de lys, mullet, etc.
    End Enum

    ''' <summary>
    ''' None has no case in GetChargeName, so an honourable ordinary set to None is named
    ''' "{unknown}".
    ''' </summary>
    Public Enum HonourableOrdinaries
        None = 0
        Pale = 1
        Fess = 2
        Bend = 3
        BendSinister = 4
        Saltire = 5
        Cross = 6
        Cheveron = 7
        Chief = 8
        Pile = 9
        Quarter = 10
    End Enum

    ''' <summary>
    ''' Dot, LargeDot and MediumDot have no case in either naming method and come out as
    ''' "{unknown}". Dot is 0, so it is the value _subordinary holds until it is set.
    ''' </summary>
    Public Enum SubOrdinaries
        Dot = 0

        Bordure = 1
        Orle = 2
        Lozenge = 3

        GreekCross = 4
        PatriarchalCross = 5
        LatinCross = 6
        PointedCross = 7
        MalteseCross = 8
        CrossPotent = 9
        CrossFormy = 10
        CrossCrosslet = 11
        CrossCrossletFitched = 12
        CrossPommel = 13
        CrossCalvary = 14

        LargeDot = 15
        MediumDot = 16

        Roundel = 17
        Fountain = 18
    End Enum

    Private _type As ChargeType = ChargeType.HonourableOrdinary

    ''' <summary>
    ''' With the default _type, a new Charge is named "a bend".
    ''' </summary>
    Private _honourable As HonourableOrdinaries = HonourableOrdinaries.Bend
    ''' <summary>
    ''' Never initialised, so it starts as Dot. GetChargeName reads it only when _type is
    ''' SubOrdinary, but IsBorder reads it whatever the type.
    ''' </summary>
    Private _subordinary As SubOrdinaries


    Private _fill1 As ChargeFill
    Private _fill2 As ChargeFill

    Private _deleted As Boolean = False
    ''' <summary>
    ''' Starts at -1. The setter accepts any integer without checking it.
    ''' </summary>
    Private _parent As Integer = -1

    Private _zorder As Integer = 0
    Private _shieldposition As Integer = 0
    ''' <summary>
    ''' Read only when naming the Cross ordinary, where it is compared against
    ''' utils.DiminuitiveOfCross values.
    ''' </summary>
    Private _diminutive As Integer = 0

    ''' <summary>
    ''' Each fill gets its own ChargeFill, so changing one does not change the other. Because the
    ''' first fill is Gules, a new Charge switched to a roundel is named "a torteau".
    ''' </summary>
    Public Sub New()
        _fill1 = New ChargeFill
        _fill1.FillType = ChargeFill.FillTypes.Tincture
        _fill1.TinctureValue1 = ChargeFill.BaseTinctures.Gules
        _fill2 = New ChargeFill
        _fill2.FillType = ChargeFill.FillTypes.Tincture
        _fill2.TinctureValue1 = ChargeFill.BaseTinctures.Azure

    End Sub

    Public Property Diminutive() As Integer
        Get
            Return _diminutive
        End Get
        Set(ByVal value As Integer)
            _diminutive = value
        End Set
    End Property
    Public Property Position() As Integer
        Get
            Return _shieldposition
        End Get
        Set(ByVal value As Integer)
            _shieldposition = value
        End Set
    End Property

    Public Property Deleted() As Boolean
        Get
            Return _deleted
        End Get
        Set(ByVal value As Boolean)
            _deleted = value
        End Set
    End Property

    Public Property zOrder() As Integer
        Get
            Return _zorder
        End Get
        Set(ByVal value As Integer)
            _zorder = value
        End Set
    End Property

    Public Property Parent() As Integer
        Get
            Return _parent
        End Get
        Set(ByVal value As Integer)
            _parent = value
        End Set
    End Property

    Public Property Type() As ChargeType
        Get
            Return _type
        End Get
        Set(ByVal value As ChargeType)
            _type = value
        End Set
    End Property
    ''' <summary>
    ''' The setter takes whatever is passed. RoundelName and RoundelNamePlural read TinctureValue1
    ''' straight from this object.
    ''' </summary>
    Public Property Fill1() As ChargeFill
        Get
            Return _fill1
        End Get
        Set(ByVal value As ChargeFill)
            _fill1 = value
        End Set
    End Property
    Public Property Fill2() As ChargeFill
        Get
            Return _fill2
        End Get
        Set(ByVal value As ChargeFill)
            _fill2 = value
        End Set
    End Property


    Public Property SubOrdinaryType() As SubOrdinaries
        Get
            Return _subordinary
        End Get
        Set(ByVal value As SubOrdinaries)
            _subordinary = value
        End Set
    End Property

    Public Property HonourableOrdinaryType() As HonourableOrdinaries
        Get
            Return _honourable
        End Get
        Set(ByVal value As HonourableOrdinaries)
            _honourable = value
        End Set
    End Property

    ''' <summary>
    ''' Only _subordinary is tested, not _type. A charge of another type whose _subordinary still
    ''' holds Bordure or Orle also returns True.
    ''' </summary>
    Public Function IsBorder() As Boolean
        Dim bRes As Boolean = False
        If _subordinary = SubOrdinaries.Bordure Or _subordinary = SubOrdinaries.Orle Then bRes = True
        Return bRes
    End Function

    ''' <summary>
    ''' Only subordinaries get a plural here. Any other type falls through to an empty string, and
    ''' an unlisted subordinary gives "{unknown}".
    ''' </summary>
    Public Function GetChargeNamePlural() As String

        If _type = ChargeType.SubOrdinary Then
            Select Case _subordinary
                Case SubOrdinaries.Bordure
                    Return "bordures"
                Case SubOrdinaries.Orle
                    Return "orles"
                Case SubOrdinaries.Lozenge
                    Return "lozenges"
                Case SubOrdinaries.GreekCross
                    Return "greek crosses"
                Case SubOrdinaries.LatinCross
                    Return "latin crosses"
                Case SubOrdinaries.PatriarchalCross
                    Return "partriarchal crosses"
                Case SubOrdinaries.MalteseCross
                    Return "maltese crosses"
                Case SubOrdinaries.CrossPotent
                    Return "crosses potent"
                Case SubOrdinaries.CrossFormy
                    Return "crosses formy"
                Case SubOrdinaries.CrossCrosslet
                    Return "cross crosslets"
                Case SubOrdinaries.CrossCrossletFitched
                    Return "cross crosslets fitched"
                Case SubOrdinaries.CrossPommel
                    Return "cross pommels"
                Case SubOrdinaries.CrossCalvary
                    Return "crosses calvary"
                Case SubOrdinaries.Roundel
                    Return RoundelNamePlural()
                Case SubOrdinaries.Fountain
                    Return "fountains"
                Case Else
                    Return "{unknown}"
            End Select

        End If

        Return ""
    End Function
    ''' <summary>
    ''' Gives the plural by the first fill's single tincture; for example Azure gives "hurts". A
    ''' tincture not listed returns a placeholder that keeps the word roundels.
    ''' </summary>
    Private Function RoundelNamePlural() As String
        Select Case _fill1.TinctureValue1
            Case ChargeFill.BaseTinctures.Gold
                Return "bezants"
            Case ChargeFill.BaseTinctures.Argent
                Return "plates"
            Case ChargeFill.BaseTinctures.Gules
                Return "torteaus"
            Case ChargeFill.BaseTinctures.Azure
                Return "hurts"
            Case ChargeFill.BaseTinctures.Vert
                Return "pommes"
            Case ChargeFill.BaseTinctures.Sable
                Return "pellets"
            Case ChargeFill.BaseTinctures.Purpure
                Return "golpes"
            Case Else : Return "roundels {unknown colour}"
        End Select
    End Function


    ''' <summary>
    ''' Singular partner of RoundelNamePlural, with the article included, for example Sable gives "a
    ''' pellet". Any other tincture gives a placeholder.
    ''' </summary>
    Private Function RoundelName() As String

        Select Case _fill1.TinctureValue1
            Case ChargeFill.BaseTinctures.Gold
                Return "a bezant"
            Case ChargeFill.BaseTinctures.Argent
                Return "a plate"
            Case ChargeFill.BaseTinctures.Gules
                Return "a torteau"
            Case ChargeFill.BaseTinctures.Azure
                Return "a hurt"
            Case ChargeFill.BaseTinctures.Vert
                Return "a pomme"
            Case ChargeFill.BaseTinctures.Sable
                Return "a pellet"
            Case ChargeFill.BaseTinctures.Purpure
                Return "a golpe"
            Case Else : Return "a roundel {unknown colour}"
        End Select

    End Function

    ''' <summary>
    ''' The result is built by assigning to the function name, and that value is returned when the
    ''' method ends. With v_bSimple set, the leading article is removed afterwards.
    ''' </summary>
    Public Function GetChargeName(Optional ByVal v_bSimple As Boolean = False) As String
        Dim idx As Integer

        Select Case Me._type
            Case ChargeType.SubOrdinary
                Select Case _subordinary
                    Case SubOrdinaries.Bordure
                        GetChargeName = "a bordure"
                    Case SubOrdinaries.Orle
                        GetChargeName = "an orle"
                    Case SubOrdinaries.Lozenge
                        GetChargeName = "a lozenge"
                    Case SubOrdinaries.GreekCross
                        GetChargeName = "a greek cross"
                    Case SubOrdinaries.LatinCross
                        GetChargeName = "a latin cross"
                    Case SubOrdinaries.PatriarchalCross
                        GetChargeName = "a partriarchal cross"
                    Case SubOrdinaries.MalteseCross
                        GetChargeName = "a maltese cross"
                    Case SubOrdinaries.CrossPotent
                        GetChargeName = "a cross potent"
                    Case SubOrdinaries.CrossFormy
                        GetChargeName = "a cross formy"
                    Case SubOrdinaries.CrossCrosslet
                        GetChargeName = "a cross crosslet"
                    Case SubOrdinaries.CrossCrossletFitched
                        GetChargeName = "a cross crosslet fitched"
                    Case SubOrdinaries.CrossPommel
                        GetChargeName = "a cross pommel"
                    Case SubOrdinaries.CrossCalvary
                        GetChargeName = "a cross calvary"
                    Case SubOrdinaries.Roundel
                        GetChargeName = RoundelName()
                    Case SubOrdinaries.Fountain
                        GetChargeName = "a fountain"
                    Case Else
                        GetChargeName = "{unknown}"
                End Select

            Case ChargeType.HonourableOrdinary
                Select Case _honourable
                    Case HonourableOrdinaries.Pale
                        GetChargeName = "a pale"
                    Case HonourableOrdinaries.Fess
                        GetChargeName = "a fess"
                    Case HonourableOrdinaries.Bend
                        GetChargeName = "a bend"
                    Case HonourableOrdinaries.BendSinister
                        GetChargeName = "a bend sinister"
                    Case HonourableOrdinaries.Cross
                        ' Diminutive changes the wording only for the cross. Pierced gives the
                        ' quarterly pierced form; any other value, including the default 0, gives
                        ' the plain cross.
                        Select Case _diminutive
                            ' "a cross quarterly pierced" is not one of the singular names
                            ' GetChargeNamePlural offers. That method returns an empty string for
                            ' every honourable ordinary.
                            Case utils.DiminuitiveOfCross.Pierced : GetChargeName = "a cross quarterly pierced"
                            Case Else : GetChargeName = "a cross"
                        End Select
                    Case HonourableOrdinaries.Saltire
                        GetChargeName = "a saltire"
                    Case HonourableOrdinaries.Cheveron
                        GetChargeName = "a cheveron"
                    Case HonourableOrdinaries.Chief
                        GetChargeName = "a chief"
                    Case HonourableOrdinaries.Pile
                        GetChargeName = "a pile"
                    Case HonourableOrdinaries.Quarter
                        GetChargeName = "a quarter"
                    Case Else
                        GetChargeName = "{unknown}"
                End Select
            Case Else
                GetChargeName = ""
        End Select
        ' The article is removed by cutting at the first space. Example: "a cross quarterly
        ' pierced" has its first space at index 1, so Substring(2) gives "cross quarterly
        ' pierced". "{unknown}" and "" have no space, so IndexOf returns -1 and the text is kept.
        ' The idx > 0 test also keeps the text when a space is at index 0.
        If v_bSimple Then
            idx = GetChargeName.IndexOf(" ")
            If idx > 0 Then GetChargeName = GetChargeName.Substring(idx + 1)
        End If
    End Function

End Class
