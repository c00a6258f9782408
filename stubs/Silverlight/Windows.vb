' Stand-in for Silverlight (System.Windows): the host runtime this application runs on. It keeps
' property values, element trees and events, and plays the plug-in's part in starting the
' application and delivering input; it lays out and draws nothing.
Imports System.Collections.Generic
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading

Namespace System.Windows

    Public NotInheritable Class DependencyProperty
        Friend ReadOnly DefaultValue As Object

        Friend Sub New(ByVal defaultValue As Object)
            Me.DefaultValue = defaultValue
        End Sub
    End Class

    Public Class DependencyObject
        Private ReadOnly _values As New Dictionary(Of DependencyProperty, Object)

        Public Function GetValue(ByVal dp As DependencyProperty) As Object
            Dim value As Object = Nothing
            If _values.TryGetValue(dp, value) Then Return value
            Return dp.DefaultValue
        End Function

        Public Sub SetValue(ByVal dp As DependencyProperty, ByVal value As Object)
            _values(dp) = value
        End Sub
    End Class

    Public Enum Visibility
        Visible
        Collapsed
    End Enum

    Public Enum HorizontalAlignment
        Left
        Center
        Right
        Stretch
    End Enum

    Public Enum VerticalAlignment
        Top
        Center
        Bottom
        Stretch
    End Enum

    Public Enum TextAlignment
        Center
        Left
        Right
        Justify
    End Enum

    Public Enum TextWrapping
        Wrap
        NoWrap
    End Enum

    <ComponentModel.TypeConverter(GetType(PointConverter))>
    Public Structure Point
        Public Property X As Double
        Public Property Y As Double

        Public Sub New(ByVal x As Double, ByVal y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    Public Structure Size
        Public Property Width As Double
        Public Property Height As Double

        Public Sub New(ByVal width As Double, ByVal height As Double)
            Me.Width = width
            Me.Height = height
        End Sub
    End Structure

    <ComponentModel.TypeConverter(GetType(ThicknessConverter))>
    Public Structure Thickness
        Public Property Left As Double
        Public Property Top As Double
        Public Property Right As Double
        Public Property Bottom As Double

        Public Sub New(ByVal left As Double, ByVal top As Double, ByVal right As Double, ByVal bottom As Double)
            Me.Left = left
            Me.Top = top
            Me.Right = right
            Me.Bottom = bottom
        End Sub
    End Structure

    <ComponentModel.TypeConverter(GetType(DurationConverter))>
    Public Structure Duration
        Public ReadOnly Property TimeSpan As TimeSpan

        Public Sub New(ByVal timeSpan As TimeSpan)
            Me.TimeSpan = timeSpan
        End Sub
    End Structure

    <ComponentModel.TypeConverter(GetType(FontWeightConverter))>
    Public Structure FontWeight
        Friend Weight As Integer
    End Structure

    Public NotInheritable Class FontWeights
        ''' <summary>
        ''' Bold is the only weight defined, unlike Silverlight's FontWeights, which also has
        ''' Normal, Light, SemiBold and others, so FontWeightConverter finds no property for any
        ''' other weight name.
        ''' </summary>
        Public Shared ReadOnly Property Bold As New FontWeight With {.Weight = 700}
    End Class

    ''' <summary>Resources by key: x:Key, or x:Name where no key is given.</summary>
    Public Class ResourceDictionary
        Inherits Dictionary(Of Object, Object)

        Public Overloads Function Contains(ByVal key As Object) As Boolean
            Return ContainsKey(key)
        End Function

        Public Shadows Sub Add(ByVal key As Object, ByVal value As Object)
            If key Is Nothing AndAlso TypeOf value Is Media.Animation.Timeline Then key = CType(value, Media.Animation.Timeline).Name
            MyBase.Add(key, value)
        End Sub
    End Class

    Public Class RoutedEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub RoutedEventHandler(ByVal sender As Object, ByVal e As RoutedEventArgs)

    Public Class RoutedPropertyChangedEventArgs(Of T)
        Inherits RoutedEventArgs
    End Class

    Public Delegate Sub RoutedPropertyChangedEventHandler(Of T)(ByVal sender As Object, ByVal e As RoutedPropertyChangedEventArgs(Of T))

    Public Class UIElement
        Inherits DependencyObject

        ''' <summary>
        ''' Visibility, Opacity and the other members here are plain properties that GetValue and
        ''' SetValue never reach, unlike Silverlight, where they are backed by dependency
        ''' properties.
        ''' </summary>
        Public Property Visibility As Visibility
        Public Property Opacity As Double = 1.0
        Public Property Clip As Geometry
        Public Property RenderTransform As Transform
        Public Property RenderTransformOrigin As Point
        Public Property OpacityMask As Brush
        Public Property Effect As Effects.Effect

        Public Event MouseLeftButtonUp As MouseButtonEventHandler
        Public Event MouseEnter As MouseEventHandler

        ''' <summary>Stand-in: the plug-in delivers a left mouse button release on this element.</summary>
        Public Sub RaiseMouseLeftButtonUp()
            ' The event reaches only this element's own handlers, unlike Silverlight, where
            ' MouseLeftButtonUp bubbles on to each ancestor of the element.
            Application.Deliver(Sub() RaiseEvent MouseLeftButtonUp(Me, New MouseButtonEventArgs()))
        End Sub

        ''' <summary>Stand-in: the plug-in delivers the mouse entering this element.</summary>
        Public Sub RaiseMouseEnter()
            Application.Deliver(Sub() RaiseEvent MouseEnter(Me, New MouseEventArgs()))
        End Sub
    End Class

    <Portable.Xaml.Markup.RuntimeNameProperty("Name")>
    Public Class FrameworkElement
        Inherits UIElement

        Public Shared ReadOnly WidthProperty As New DependencyProperty(Double.NaN)
        Public Shared ReadOnly HeightProperty As New DependencyProperty(Double.NaN)

        Private _resources As ResourceDictionary
        Friend NameScope As Portable.Xaml.Markup.INameScope

        Public Property Name As String
        Public Property Tag As Object
        Public Property Margin As Thickness
        Public Property HorizontalAlignment As HorizontalAlignment
        Public Property VerticalAlignment As VerticalAlignment
        Public Property Cursor As Cursor

        Public Property Width As Double
            Get
                Return CDbl(GetValue(WidthProperty))
            End Get
            Set(ByVal value As Double)
                SetValue(WidthProperty, value)
            End Set
        End Property

        Public Property Height As Double
            Get
                Return CDbl(GetValue(HeightProperty))
            End Get
            Set(ByVal value As Double)
                SetValue(HeightProperty, value)
            End Set
        End Property

        Public Property Resources As ResourceDictionary
            Get
                If _resources Is Nothing Then _resources = New ResourceDictionary()
                Return _resources
            End Get
            Set(ByVal value As ResourceDictionary)
                _resources = value
            End Set
        End Property

        Public Event Loaded As RoutedEventHandler

        Public Function FindName(ByVal name As String) As Object
            ' Only an element that LoadComponent filled holds a name scope, so FindName on any
            ' other element gives Nothing, unlike Silverlight, which searches the name scope the
            ' element belongs to.
            If NameScope Is Nothing Then Return Nothing
            Return NameScope.FindName(name)
        End Function

        Friend Sub RaiseLoaded()
            RaiseEvent Loaded(Me, New RoutedEventArgs())
        End Sub
    End Class

    Public Class StartupEventArgs
        Inherits EventArgs

        Public ReadOnly Property InitParams As IDictionary(Of String, String)

        Friend Sub New(ByVal initParams As IDictionary(Of String, String))
            Me.InitParams = initParams
        End Sub
    End Class

    Public Delegate Sub StartupEventHandler(ByVal sender As Object, ByVal e As StartupEventArgs)

    Public Class ApplicationUnhandledExceptionEventArgs
        Inherits EventArgs

        Public ReadOnly Property ExceptionObject As Exception
        Public Property Handled As Boolean

        Public Sub New(ByVal ex As Exception, ByVal handled As Boolean)
            ExceptionObject = ex
            Me.Handled = handled
        End Sub
    End Class

    Public Class Application
        Private Shared _current As Application
        Private Shared _depth As Integer
        Private _resources As New ResourceDictionary()

        Public Sub New()
            _current = Me
        End Sub

        Public Shared ReadOnly Property Current As Application
            Get
                Return _current
            End Get
        End Property

        Public Property RootVisual As UIElement

        Public Property Resources As ResourceDictionary
            Get
                Return _resources
            End Get
            Set(ByVal value As ResourceDictionary)
                _resources = value
            End Set
        End Property

        Public Event Startup As StartupEventHandler
        Public Event [Exit] As EventHandler
        Public Event UnhandledException As EventHandler(Of ApplicationUnhandledExceptionEventArgs)

        Public Shared Sub LoadComponent(ByVal component As Object, ByVal resourceLocator As Uri)
            XamlLoader.Load(component, resourceLocator)
        End Sub

        ''' <summary>
        ''' Stand-in: the plug-in starts the application with the page's init parameters, raises
        ''' Startup, then Loaded on the root visual that Startup set.
        ''' </summary>
        Public Sub Start(ByVal initParams As IDictionary(Of String, String))
            Deliver(Sub() RaiseEvent Startup(Me, New StartupEventArgs(initParams)))
            Dim root As FrameworkElement = TryCast(RootVisual, FrameworkElement)
            ' Loaded is raised on the root visual alone, unlike Silverlight, which raises it on
            ' each element as the tree is loaded.
            If root IsNot Nothing Then Deliver(AddressOf root.RaiseLoaded)
        End Sub

        ''' <summary>Stand-in: the plug-in closes the application.</summary>
        Public Sub [Stop]()
            Deliver(Sub() RaiseEvent [Exit](Me, EventArgs.Empty))
        End Sub

        ''' <summary>
        ''' Runs one piece of input from the plug-in. An exception thrown out of it goes to
        ''' UnhandledException and on to the caller unless a handler marks it handled; then the
        ''' dispatcher's queued work runs.
        ''' </summary>
        Friend Shared Sub Deliver(ByVal input As Action)
            If _depth > 0 Then
                input()
                Return
            End If
            _depth += 1
            Try
                input()
            Catch ex As Exception
                Dim args As New ApplicationUnhandledExceptionEventArgs(ex, False)
                If _current IsNot Nothing Then _current.RaiseUnhandled(args)
                If Not args.Handled Then Throw
            Finally
                _depth -= 1
                Deployment.Current.Dispatcher.RunQueued()
            End Try
        End Sub

        Private Sub RaiseUnhandled(ByVal args As ApplicationUnhandledExceptionEventArgs)
            RaiseEvent UnhandledException(Me, args)
        End Sub
    End Class

    Public NotInheritable Class Deployment
        Inherits DependencyObject

        Public Shared ReadOnly Property Current As New Deployment()
        Public ReadOnly Property Dispatcher As New Dispatcher()
    End Class

End Namespace

Namespace System.Windows.Threading

    Public Class Dispatcher
        Private ReadOnly _queue As New Queue(Of Action)

        ''' <summary>
        ''' Work queued here runs only when the outermost Deliver ends, and nothing is returned,
        ''' unlike Silverlight, whose dispatcher runs it from the UI thread's message loop and
        ''' returns a DispatcherOperation.
        ''' </summary>
        Public Sub BeginInvoke(ByVal d As [Delegate], ByVal ParamArray args() As Object)
            _queue.Enqueue(Sub() d.DynamicInvoke(args))
        End Sub

        Public Sub BeginInvoke(ByVal a As Action)
            _queue.Enqueue(a)
        End Sub

        Friend Sub RunQueued()
            Do While _queue.Count > 0
                _queue.Dequeue()()
            Loop
        End Sub
    End Class

End Namespace

Namespace System.Windows.Input

    Public Class MouseEventArgs
        Inherits RoutedEventArgs
    End Class

    Public Class MouseButtonEventArgs
        Inherits MouseEventArgs
    End Class

    Public Delegate Sub MouseEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Delegate Sub MouseButtonEventHandler(ByVal sender As Object, ByVal e As MouseButtonEventArgs)

    Public NotInheritable Class Cursor
    End Class

    Public NotInheritable Class Cursors
        Public Shared ReadOnly Property Hand As New Cursor()
    End Class

End Namespace
