' Stand-in for Silverlight's XAML reader: Application.LoadComponent reads the XAML embedded in
' the application's assembly with Portable.Xaml, onto the component given, and keeps the names
' it registers for FindName. The converters turn the text the XAML writes into values.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports Portable.Xaml

<Assembly: Portable.Xaml.Markup.XmlnsDefinition("http://schemas.microsoft.com/winfx/2006/xaml/presentation", "System.Windows")>
<Assembly: Portable.Xaml.Markup.XmlnsDefinition("http://schemas.microsoft.com/winfx/2006/xaml/presentation", "System.Windows.Controls")>
<Assembly: Portable.Xaml.Markup.XmlnsDefinition("http://schemas.microsoft.com/winfx/2006/xaml/presentation", "System.Windows.Documents")>
<Assembly: Portable.Xaml.Markup.XmlnsDefinition("http://schemas.microsoft.com/winfx/2006/xaml/presentation", "System.Windows.Shapes")>
<Assembly: Portable.Xaml.Markup.XmlnsDefinition("http://schemas.microsoft.com/winfx/2006/xaml/presentation", "System.Windows.Media")>
<Assembly: Portable.Xaml.Markup.XmlnsDefinition("http://schemas.microsoft.com/winfx/2006/xaml/presentation", "System.Windows.Media.Animation")>
<Assembly: Portable.Xaml.Markup.XmlnsDefinition("http://schemas.microsoft.com/winfx/2006/xaml/presentation", "System.Windows.Media.Effects")>

Namespace System.Windows

    Friend NotInheritable Class XamlLoader
        Private Shared ReadOnly Context As New XamlSchemaContext()

        ''' <summary>resourceLocator is "/Assembly;component/Name.xaml", the resource's logical name after ";component/".</summary>
        Friend Shared Sub Load(ByVal component As Object, ByVal resourceLocator As Uri)
            Dim parts() As String = resourceLocator.OriginalString.Split(New String() {";component/"}, StringSplitOptions.None)
            Dim asm As Reflection.Assembly = Reflection.Assembly.Load(parts(0).TrimStart("/"c))
            Using stream As IO.Stream = asm.GetManifestResourceStream(parts(1))
                If stream Is Nothing Then Throw New IO.IOException("No resource " & resourceLocator.OriginalString)
                Dim reader As New XamlXmlReader(stream, Context, New XamlXmlReaderSettings With {.LocalAssembly = asm})
                Dim writer As New XamlObjectWriter(Context, New XamlObjectWriterSettings With {.RootObjectInstance = component})
                XamlServices.Transform(reader, writer)
                Dim root As FrameworkElement = TryCast(component, FrameworkElement)
                If root IsNot Nothing Then root.NameScope = writer.RootNameScope
            End Using
        End Sub
    End Class

    Friend MustInherit Class TextConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            Return Parse(CStr(value).Trim())
        End Function

        Protected MustOverride Function Parse(ByVal text As String) As Object

        Protected Shared Function Numbers(ByVal text As String) As Double()
            Return text.Split(New Char() {","c, " "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) Double.Parse(s, CultureInfo.InvariantCulture)).ToArray()
        End Function
    End Class

    Friend NotInheritable Class PointConverter
        Inherits TextConverter

        Protected Overrides Function Parse(ByVal text As String) As Object
            Dim n() As Double = Numbers(text)
            Return New Point(n(0), n(1))
        End Function
    End Class

    Friend NotInheritable Class ThicknessConverter
        Inherits TextConverter

        Protected Overrides Function Parse(ByVal text As String) As Object
            Dim n() As Double = Numbers(text)
            If n.Length = 1 Then Return New Thickness(n(0), n(0), n(0), n(0))
            If n.Length = 2 Then Return New Thickness(n(0), n(1), n(0), n(1))
            Return New Thickness(n(0), n(1), n(2), n(3))
        End Function
    End Class

    Friend NotInheritable Class DurationConverter
        Inherits TextConverter

        Protected Overrides Function Parse(ByVal text As String) As Object
            ' Only a time span is read, unlike Silverlight, where Duration also accepts Automatic
            ' and Forever; both words throw here.
            Return New Duration(TimeSpan.Parse(text, CultureInfo.InvariantCulture))
        End Function
    End Class

    Friend NotInheritable Class FontWeightConverter
        Inherits TextConverter

        Protected Overrides Function Parse(ByVal text As String) As Object
            Return GetType(FontWeights).GetProperty(text, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.IgnoreCase).GetValue(Nothing)
        End Function
    End Class

    Friend NotInheritable Class PropertyPathConverter
        Inherits TextConverter

        Protected Overrides Function Parse(ByVal text As String) As Object
            Return New PropertyPath(text)
        End Function
    End Class

    Friend NotInheritable Class RepeatBehaviorConverter
        Inherits TextConverter

        Protected Overrides Function Parse(ByVal text As String) As Object
            ' Counts such as 3x and plain time spans, which Silverlight accepts as repeat
            ' behaviours, are refused here.
            If text <> "Forever" Then Throw New FormatException("Unsupported RepeatBehavior " & text)
            Return RepeatBehavior.Forever
        End Function
    End Class

    ''' <summary>"#AARRGGBB", "#RRGGBB", or a colour name the XAML uses.</summary>
    Friend NotInheritable Class ColorConverter
        Inherits TextConverter

        Protected Overrides Function Parse(ByVal text As String) As Object
            ' Only these two names are known, unlike Silverlight XAML, which accepts every named
            ' colour such as Red or Blue; any other name throws below.
            Select Case text.ToLowerInvariant()
                Case "yellow"
                    text = "#FFFFFF00"
                Case "lime"
                    text = "#FF00FF00"
            End Select
            If Not text.StartsWith("#") Then Throw New FormatException("Unknown colour " & text)
            Dim argb As UInteger = UInteger.Parse(text.Substring(1), NumberStyles.HexNumber)
            If text.Length = 7 Then argb = argb Or &HFF000000UI
            Return Color.FromArgb(CByte(argb >> 24), CByte((argb >> 16) And 255), CByte((argb >> 8) And 255), CByte(argb And 255))
        End Function
    End Class

    Friend NotInheritable Class BrushConverter
        Inherits TextConverter

        Protected Overrides Function Parse(ByVal text As String) As Object
            Return New SolidColorBrush(CType(New ColorConverter().ConvertFrom(text), Color))
        End Function
    End Class

    ''' <summary>Path markup: F (fill rule), M, L, C, A and Z, in absolute coordinates.</summary>
    Friend NotInheritable Class GeometryConverter
        Inherits TextConverter

        Private Shared ReadOnly Token As New Regex("[-+]?(?:\d+\.?\d*|\.\d+)(?:[eE][-+]?\d+)?|[A-Za-z]")

        Protected Overrides Function Parse(ByVal text As String) As Object
            Dim tokens As MatchCollection = Token.Matches(text)
            Dim geometry As New PathGeometry()
            Dim figure As PathFigure = Nothing
            Dim i As Integer = 0
            Dim command As Char = "M"c
            Dim number As Func(Of Double) = Function()
                                                i += 1
                                                Return Double.Parse(tokens(i - 1).Value, CultureInfo.InvariantCulture)
                                            End Function
            Dim nextPoint As Func(Of Point) = Function() New Point(number(), number())

            Do While i < tokens.Count
                If Char.IsLetter(tokens(i).Value(0)) Then
                    command = tokens(i).Value(0)
                    i += 1
                End If
                ' H, V, Q and S, which belong to Silverlight's path mini-language, fall to the
                ' Else branch here and throw.
                Select Case command
                    Case "F"c
                        geometry.FillRule = If(number() = 1, FillRule.Nonzero, FillRule.EvenOdd)
                        command = "?"c
                    Case "M"c
                        figure = New PathFigure With {.StartPoint = nextPoint()}
                        geometry.Figures.Add(figure)
                        command = "L"c
                    Case "L"c
                        figure.Segments.Add(New LineSegment With {.Point = nextPoint()})
                    Case "C"c
                        figure.Segments.Add(New BezierSegment With {.Point1 = nextPoint(), .Point2 = nextPoint(), .Point3 = nextPoint()})
                    Case "A"c
                        Dim arc As New ArcSegment With {.Size = New Size(number(), number())}
                        ' The arc's rotation angle is read and dropped, unlike Silverlight, which
                        ' keeps it as the segment's RotationAngle.
                        number()
                        arc.IsLargeArc = number() <> 0
                        arc.SweepDirection = If(number() <> 0, SweepDirection.Clockwise, SweepDirection.Counterclockwise)
                        arc.Point = nextPoint()
                        figure.Segments.Add(arc)
                    Case "Z"c
                        figure.IsClosed = True
                        command = "?"c
                    Case Else
                        Throw New FormatException("Unsupported path markup at " & tokens(i).Value)
                End Select
            Loop
            Return geometry
        End Function
    End Class

    Friend NotInheritable Class PathFigureCollectionConverter
        Inherits TextConverter

        Protected Overrides Function Parse(ByVal text As String) As Object
            Return CType(New GeometryConverter().ConvertFrom(text), PathGeometry).Figures
        End Function
    End Class

End Namespace
