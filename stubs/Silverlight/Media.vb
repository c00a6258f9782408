' Stand-in for Silverlight (System.Windows.Media, .Imaging, .Animation, .Effects, .Shapes):
' brushes, geometry, transforms, shapes and the storyboard hold their values; nothing is drawn
' and no animation clock runs.
Imports System.Collections.ObjectModel
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports Portable.Xaml.Markup

Namespace System.Windows.Media

    Public Enum SweepDirection
        Counterclockwise
        Clockwise
    End Enum

    Public Enum FillRule
        EvenOdd
        Nonzero
    End Enum

    Public Enum Stretch
        None
        Fill
        Uniform
        UniformToFill
    End Enum

    Public Enum AlignmentX
        Left
        Center
        Right
    End Enum

    Public Enum AlignmentY
        Top
        Center
        Bottom
    End Enum

    <ComponentModel.TypeConverter(GetType(ColorConverter))>
    Public Structure Color
        Public Property A As Byte
        Public Property R As Byte
        Public Property G As Byte
        Public Property B As Byte

        Public Shared Function FromArgb(ByVal a As Byte, ByVal r As Byte, ByVal g As Byte, ByVal b As Byte) As Color
            Return New Color With {.A = a, .R = r, .G = g, .B = b}
        End Function
    End Structure

    Public NotInheritable Class Colors
        Public Shared ReadOnly Property White As Color = Color.FromArgb(255, 255, 255, 255)
    End Class

    <ComponentModel.TypeConverter(GetType(BrushConverter))>
    Public MustInherit Class Brush
        Inherits DependencyObject

        Public Property Transform As Transform
    End Class

    Public NotInheritable Class SolidColorBrush
        Inherits Brush

        Public Property Color As Color

        Public Sub New()
        End Sub

        Public Sub New(ByVal color As Color)
            Me.Color = color
        End Sub
    End Class

    Public MustInherit Class ImageSource
        Inherits DependencyObject
    End Class

    Public MustInherit Class TileBrush
        Inherits Brush

        Public Property Stretch As Stretch = Stretch.Fill
        Public Property AlignmentX As AlignmentX = AlignmentX.Center
        Public Property AlignmentY As AlignmentY = AlignmentY.Center
    End Class

    Public NotInheritable Class ImageBrush
        Inherits TileBrush

        Public Property ImageSource As ImageSource
    End Class

    Public NotInheritable Class DoubleCollection
        Inherits Collection(Of Double)
    End Class

    Public NotInheritable Class PointCollection
        Inherits Collection(Of Point)
    End Class

    Public MustInherit Class Transform
        Inherits DependencyObject
    End Class

    Public NotInheritable Class TransformCollection
        Inherits Collection(Of Transform)
    End Class

    <ContentProperty("Children")>
    Public NotInheritable Class TransformGroup
        Inherits Transform

        Public Property Children As New TransformCollection()
    End Class

    Public NotInheritable Class TranslateTransform
        Inherits Transform

        Public Property X As Double
        Public Property Y As Double
    End Class

    Public NotInheritable Class ScaleTransform
        Inherits Transform

        Public Property ScaleX As Double = 1
        Public Property ScaleY As Double = 1
    End Class

    Public NotInheritable Class RotateTransform
        Inherits Transform

        Public Property Angle As Double
        Public Property CenterX As Double
        Public Property CenterY As Double
    End Class

    <ComponentModel.TypeConverter(GetType(GeometryConverter))>
    Public MustInherit Class Geometry
        Inherits DependencyObject

        Public Property Transform As Transform
    End Class

    <ContentProperty("Figures")>
    Public NotInheritable Class PathGeometry
        Inherits Geometry

        Public Property Figures As New PathFigureCollection()
        Public Property FillRule As FillRule
    End Class

    <ComponentModel.TypeConverter(GetType(PathFigureCollectionConverter))>
    Public NotInheritable Class PathFigureCollection
        Inherits Collection(Of PathFigure)
    End Class

    <ContentProperty("Segments")>
    Public NotInheritable Class PathFigure
        Inherits DependencyObject

        Public Property StartPoint As Point
        Public Property IsClosed As Boolean
        Public Property Segments As New PathSegmentCollection()
    End Class

    Public NotInheritable Class PathSegmentCollection
        Inherits Collection(Of PathSegment)
    End Class

    Public MustInherit Class PathSegment
        Inherits DependencyObject
    End Class

    Public NotInheritable Class LineSegment
        Inherits PathSegment

        Public Property Point As Point
    End Class

    Public NotInheritable Class BezierSegment
        Inherits PathSegment

        Public Property Point1 As Point
        Public Property Point2 As Point
        Public Property Point3 As Point
    End Class

    Public NotInheritable Class ArcSegment
        Inherits PathSegment

        Public Property Point As Point
        Public Property Size As Size
        Public Property IsLargeArc As Boolean
        Public Property SweepDirection As SweepDirection
    End Class

End Namespace

Namespace System.Windows.Media.Imaging

    Public MustInherit Class BitmapSource
        Inherits ImageSource
    End Class

    Public NotInheritable Class BitmapImage
        Inherits BitmapSource

        ''' <summary>
        ''' The URI is thrown away in this stub, while Silverlight's BitmapImage keeps it as
        ''' UriSource and loads the image from it.
        ''' </summary>
        Public Sub New(ByVal uriSource As Uri)
        End Sub
    End Class

    ''' <summary>A bitmap of the given size; Render and Invalidate draw nothing here.</summary>
    Public NotInheritable Class WriteableBitmap
        Inherits BitmapSource

        ''' <summary>
        ''' Both sizes are ignored here, while Silverlight's WriteableBitmap reports them as
        ''' PixelWidth and PixelHeight and allocates a Pixels array of pixelWidth times pixelHeight
        ''' entries.
        ''' </summary>
        Public Sub New(ByVal pixelWidth As Integer, ByVal pixelHeight As Integer)
        End Sub

        Public Sub Render(ByVal element As UIElement, ByVal transform As Transform)
        End Sub

        Public Sub Invalidate()
        End Sub
    End Class

End Namespace

Namespace System.Windows.Media.Effects

    Public MustInherit Class Effect
        Inherits DependencyObject
    End Class

    Public NotInheritable Class DropShadowEffect
        Inherits Effect

        Public Property ShadowDepth As Double = 5
    End Class

End Namespace

Namespace System.Windows.Media.Animation

    <ComponentModel.TypeConverter(GetType(RepeatBehaviorConverter))>
    Public Structure RepeatBehavior
        Public Shared ReadOnly Property Forever As New RepeatBehavior With {.IsForever = True}
        Public Property IsForever As Boolean
    End Structure

    ''' <summary>x:Name is its Name, and its key where a resource has no x:Key.</summary>
    <RuntimeNameProperty("Name")>
    Public MustInherit Class Timeline
        Inherits DependencyObject

        Public Property Name As String

        Public Property Duration As Duration
        Public Property RepeatBehavior As RepeatBehavior
        Public Property AutoReverse As Boolean
    End Class

    Public NotInheritable Class TimelineCollection
        Inherits Collection(Of Timeline)
    End Class

    Public NotInheritable Class DoubleAnimation
        Inherits Timeline

        Public Property From As Double?
        Public Property [To] As Double?
    End Class

    ''' <summary>
    ''' Begin checks, as Silverlight does, that every animation names its target; no clock runs.
    ''' </summary>
    <ContentProperty("Children")>
    Public NotInheritable Class Storyboard
        Inherits Timeline

        Public Shared ReadOnly TargetNameProperty As New DependencyProperty(Nothing)
        Public Shared ReadOnly TargetPropertyProperty As New DependencyProperty(Nothing)

        Public ReadOnly Property Children As New TimelineCollection()

        Public Shared Function GetTargetName(ByVal element As Timeline) As String
            Return CStr(element.GetValue(TargetNameProperty))
        End Function

        Public Shared Sub SetTargetName(ByVal element As Timeline, ByVal name As String)
            element.SetValue(TargetNameProperty, name)
        End Sub

        Public Shared Function GetTargetProperty(ByVal element As Timeline) As PropertyPath
            Return CType(element.GetValue(TargetPropertyProperty), PropertyPath)
        End Function

        Public Shared Sub SetTargetProperty(ByVal element As Timeline, ByVal path As PropertyPath)
            element.SetValue(TargetPropertyProperty, path)
        End Sub

        Public Sub Begin()
            For Each child As Timeline In Children
                ' Only an empty or missing name is rejected here. The name is never looked up, so
                ' a TargetName that matches no element passes in this stub, while Silverlight
                ' fails to resolve it and throws.
                If String.IsNullOrEmpty(GetTargetName(child)) OrElse GetTargetProperty(child) Is Nothing Then
                    Throw New InvalidOperationException("Cannot resolve TargetName of an animation in the storyboard.")
                End If
            Next
        End Sub
    End Class

End Namespace

Namespace System.Windows

    <ComponentModel.TypeConverter(GetType(PropertyPathConverter))>
    Public NotInheritable Class PropertyPath
        Public ReadOnly Property Path As String

        Public Sub New(ByVal path As String)
            Me.Path = path
        End Sub
    End Class

End Namespace

Namespace System.Windows.Shapes

    Public MustInherit Class Shape
        Inherits FrameworkElement

        Public Property Fill As Brush
        Public Property Stroke As Brush
        Public Property StrokeThickness As Double = 1
        Public Property StrokeMiterLimit As Double = 10
        Public Property StrokeDashArray As DoubleCollection
        ''' <summary>
        ''' Every shape here starts with Stretch None, while in Silverlight a Rectangle or an
        ''' Ellipse starts with Stretch Fill.
        ''' </summary>
        Public Property Stretch As Stretch
    End Class

    Public NotInheritable Class Path
        Inherits Shape

        Public Property Data As Geometry
    End Class

    Public NotInheritable Class Rectangle
        Inherits Shape

        Public Property RadiusX As Double
        Public Property RadiusY As Double
    End Class

    Public NotInheritable Class Ellipse
        Inherits Shape
    End Class

    Public NotInheritable Class Line
        Inherits Shape

        Public Property X1 As Double
        Public Property Y1 As Double
        Public Property X2 As Double
        Public Property Y2 As Double
    End Class

    Public NotInheritable Class Polyline
        Inherits Shape

        Public Property Points As New PointCollection()
    End Class

End Namespace
