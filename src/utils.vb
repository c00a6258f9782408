Imports System.Runtime.Serialization.Json
Imports System.Windows.Resources
Imports System.Windows.Media
Imports System.Windows.Controls

Module utils

    ''' <summary>
    ''' Builds an arc to the given point with equal radii, always taking the shorter arc. Like LSeg,
    ''' the segment starts where the previous segment in its figure ended.
    ''' </summary>
    Public Function ArcSeg(ByVal x As Double, ByVal y As Double, ByVal radius As Double) As ArcSegment
        Dim ArcSeg1 As New System.Windows.Media.ArcSegment
        ArcSeg1.Point = New System.Windows.Point(x, y)
        ArcSeg1.IsLargeArc = False
        ArcSeg1.Size = New System.Windows.Size(radius, radius)
        Return ArcSeg1
    End Function

    Public Function LSeg(ByVal x As Double, ByVal y As Double) As LineSegment
        Dim LSeg1 As New System.Windows.Media.LineSegment
        LSeg1.Point = New System.Windows.Point(x, y)
        Return LSeg1
    End Function

    Public Enum RectTypes
        Field
        Thumbs
    End Enum

    Public Enum ScreenAreaTypes
        DivisionOfField
        Charge
    End Enum

    ''' <summary>
    ''' Charge.Diminutive of a cross: 1 is the quarterly pierced cross, any other value the plain one.
    ''' </summary>
    Public Enum DiminuitiveOfCross
        Standard = 0
        Pierced = 1
    End Enum

    ''' <summary>
    ''' The shield modes that the designer tests by name, compared with App.ShieldMode.
    ''' </summary>
    Public Enum ShieldDesignMode
        DivOfField = 2
        Party = 3
        Transition = 4
    End Enum
End Module
