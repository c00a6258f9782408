' Holds one placement of a charge: its X and Y position, separate horizontal and vertical scale
' factors and a whole-number rotation. It starts at the origin with unit scale and no rotation,
' and GetPoint packs the position into a WPF Point.
Imports System.Windows

Public Class ChargePos
    Dim X As Double = 0
    Dim Y As Double = 0
    Dim XScale As Double = 1
    Dim YScale As Double = 1
    Dim Rot As Integer = 0

    Public Property Rotation() As Double
        Get
            Return Rot
        End Get
        Set(ByVal value As Double)
            ' Rotation is stored as an Integer, so CInt rounds fractions to the nearest whole
            ' number, with halves going to the even neighbour: 2.5 becomes 2 and 3.5 becomes 4.
            Rot = CInt(value)
        End Set
    End Property

    Public Function GetPoint() As Point
        Return New Point() With {.X = Me.X, .Y = Me.Y}
    End Function

    Public Property ScaleX() As Double
        Get
            Return XScale
        End Get
        Set(ByVal value As Double)
            XScale = value
        End Set
    End Property

    Public Property ScaleY() As Double
        Get
            Return YScale
        End Get
        Set(ByVal value As Double)
            YScale = value
        End Set
    End Property

    Public Property PosX() As Double
        Get
            Return X
        End Get
        Set(ByVal value As Double)
            X = value
        End Set
    End Property

    Public Property PosY() As Double
        Get
            Return Y
        End Get
        Set(ByVal value As Double)
            Y = value
        End Set
    End Property
End Class
