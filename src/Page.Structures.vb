Imports System.Runtime.Serialization.Json
Imports System.Windows.Resources
Imports System.Windows.Controls

Partial Public Class Page
    Inherits UserControl

#Region "Page Structures"
    ''' <summary>
    ''' Holds a drawing area in canvas units: t and l are its top-left corner and w and h its size,
    ''' as DrawSquare and DrawThePale read them. DrawTheOrle and DrawTheBordure overwrite l and t on
    ''' their copies to place the inset outlines.
    ''' </summary>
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
        ''' <summary>
        ''' DrawSquare takes one line type per side: l and r for the vertical sides, t and b for the
        ''' horizontal ones. Each type also shifts the corners that side touches.
        ''' </summary>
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
    ''' <summary>
    ''' Set on the first InitializeComponent call, so any later call returns at once and Page.xaml
    ''' is loaded only once.
    ''' </summary>
    Private _contentLoaded As Boolean
#End Region

    ''' <summary>
    ''' Loads Page.xaml onto this page and binds each named element to its field.
    ''' </summary>
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Application.LoadComponent(Me, New System.Uri("/ShieldDesigner;component/Page.xaml", System.UriKind.Relative))
        Me.SelectionFade = CType(Me.FindName("SelectionFade"), System.Windows.Media.Animation.Storyboard)
        Me.designer1 = CType(Me.FindName("designer1"), Grid)
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"), Canvas)
        Me.Surround = CType(Me.FindName("Surround"), Canvas)
        Me.ShieldArea = CType(Me.FindName("ShieldArea"), Canvas)
        Me.errortext = CType(Me.FindName("errortext"), TextBlock)
        Me.ShieldEdge = CType(Me.FindName("ShieldEdge"), Canvas)
        Me.SelectionArea = CType(Me.FindName("SelectionArea"), Canvas)
        Me.DeleteSelected = CType(Me.FindName("DeleteSelected"), Canvas)
        Me.AddFieldDivision = CType(Me.FindName("AddFieldDivision"), Canvas)
        Me.AddOrdinary = CType(Me.FindName("AddOrdinary"), Canvas)
        Me.loadwarning0 = CType(Me.FindName("loadwarning0"), Canvas)
        Me.loadwarning1 = CType(Me.FindName("loadwarning1"), Canvas)
        Me.TinctureGrid = CType(Me.FindName("TinctureGrid"), Grid)
        Me.TinctureSelect = CType(Me.FindName("TinctureSelect"), Button)
        Me.TinctureArea = CType(Me.FindName("TinctureArea"), Canvas)
        Me.FurArea = CType(Me.FindName("FurArea"), Canvas)
        Me.MoreTincts = CType(Me.FindName("MoreTincts"), Button)
        Me.Chequy = CType(Me.FindName("Chequy"), Canvas)
        Me.TinctureArea2 = CType(Me.FindName("TinctureArea2"), Canvas)
        Me.DivCountArea = CType(Me.FindName("DivCountArea"), Canvas)
        Me.sldDivCount = CType(Me.FindName("sldDivCount"), Slider)
        Me.DivCount = CType(Me.FindName("DivCount"), TextBlock)
        Me.DivLineGrid = CType(Me.FindName("DivLineGrid"), Grid)
        Me.DivisionLineSelect = CType(Me.FindName("DivisionLineSelect"), Button)
        Me.DivisionLinesArea = CType(Me.FindName("DivisionLinesArea"), Canvas)
        Me.OptionsSelection = CType(Me.FindName("OptionsSelection"), Grid)
        Me.OptionsSelect = CType(Me.FindName("OptionsSelect"), Button)
        Me.SaveChanges = CType(Me.FindName("SaveChanges"), Button)
        Me.ClearShield = CType(Me.FindName("ClearShield"), Button)
        Me.RandomShield = CType(Me.FindName("RandomShield"), Button)
        Me.Popup1 = CType(Me.FindName("Popup1"), Canvas)
        Me.PopupTitle = CType(Me.FindName("PopupTitle"), TextBlock)
        Me.IconArea = CType(Me.FindName("IconArea"), Canvas)
        Me.PopupItemDetails = CType(Me.FindName("PopupItemDetails"), TextBlock)
        Me.RHOptionArea = CType(Me.FindName("RHOptionArea"), Canvas)
        Me.ChargeOptions = CType(Me.FindName("ChargeOptions"), Canvas)
        Me.ClosePopup1 = CType(Me.FindName("ClosePopup1"), Button)
        Me.Popup2 = CType(Me.FindName("Popup2"), Canvas)
        Me.Popup2Title = CType(Me.FindName("Popup2Title"), TextBlock)
        Me.Icon2Area = CType(Me.FindName("Icon2Area"), Canvas)
        Me.Popup2ItemDetails = CType(Me.FindName("Popup2ItemDetails"), TextBlock)
        Me.ClosePopup2 = CType(Me.FindName("ClosePopup2"), Button)
        Me.viewer1 = CType(Me.FindName("viewer1"), Grid)
    End Sub

End Class
