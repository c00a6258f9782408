Imports System.Runtime.Serialization.Json
Imports System.Windows.Resources
Imports System.Windows.Controls

Partial Public Class Page
    Inherits UserControl

#Region "Page Structures"
    Private Structure myRect
        Dim t As Double
        Dim l As Double
        Dim w As Double
        Dim h As Double
        Dim mid_h As Double
    End Structure

    ''' <summary>
    ''' Each member defaults to Shield.LineTypes.None, the zero member of that enum.
    ''' </summary>
    Private Structure myRectLinetypes
        Dim l As Shield.LineTypes
        Dim t As Shield.LineTypes
        Dim r As Shield.LineTypes
        Dim b As Shield.LineTypes
    End Structure

    ''' <summary>
    ''' Carries the same type, position and tincture that AddSubOrdinary takes as arguments.
    ''' </summary>
    Private Structure SubOrdinaryInfo
        Dim shieldPos As Integer
        Dim subOrdType As Charge.SubOrdinaries
        Dim tincture As ChargeFill.BaseTinctures
    End Structure

    Private Structure screenItem
        Dim areaType As utils.ScreenAreaTypes
        Dim itemNum As Integer
        Dim fillNum As Integer
    End Structure

    ''' <summary>
    ''' Values are explicit, and none is 0, so a new variable of this type starts as none.
    ''' </summary>
    Private Enum tinctureSelection
        none = 0
        one = 1
        two = 2
    End Enum

#End Region

#Region "Page Variables"
    Private _contentLoaded As Boolean
#End Region

End Class
