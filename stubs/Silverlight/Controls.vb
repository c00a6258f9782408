' Stand-in for Silverlight (System.Windows.Controls, .Primitives, .Documents): the controls and
' panels the application's XAML and code use. Panels hold their children; nothing is laid out.
Imports System.Collections.ObjectModel
Imports System.Windows.Documents
Imports System.Windows.Media
Imports Portable.Xaml.Markup

Namespace System.Windows.Controls

    Public Class UIElementCollection
        Inherits Collection(Of UIElement)
    End Class

    <ContentProperty("Children")>
    Public Class Panel
        Inherits FrameworkElement

        Public ReadOnly Property Children As New UIElementCollection()
        Public Property Background As Brush
    End Class

    Public Class Canvas
        Inherits Panel

        Public Shared ReadOnly LeftProperty As New DependencyProperty(0.0)
        Public Shared ReadOnly TopProperty As New DependencyProperty(0.0)

        Public Shared Function GetLeft(ByVal element As UIElement) As Double
            Return CDbl(element.GetValue(LeftProperty))
        End Function

        Public Shared Sub SetLeft(ByVal element As UIElement, ByVal length As Double)
            element.SetValue(LeftProperty, length)
        End Sub

        Public Shared Function GetTop(ByVal element As UIElement) As Double
            Return CDbl(element.GetValue(TopProperty))
        End Function

        Public Shared Sub SetTop(ByVal element As UIElement, ByVal length As Double)
            element.SetValue(TopProperty, length)
        End Sub
    End Class

    Public Class Grid
        Inherits Panel

        Public Shared ReadOnly ColumnProperty As New DependencyProperty(0)

        Public Shared Function GetColumn(ByVal element As FrameworkElement) As Integer
            Return CInt(element.GetValue(ColumnProperty))
        End Function

        Public Shared Sub SetColumn(ByVal element As FrameworkElement, ByVal value As Integer)
            element.SetValue(ColumnProperty, value)
        End Sub
    End Class

    Public NotInheritable Class ToolTipService
        Public Shared ReadOnly ToolTipProperty As New DependencyProperty(Nothing)

        Public Shared Function GetToolTip(ByVal element As DependencyObject) As Object
            Return element.GetValue(ToolTipProperty)
        End Function

        Public Shared Sub SetToolTip(ByVal element As DependencyObject, ByVal value As Object)
            element.SetValue(ToolTipProperty, value)
        End Sub
    End Class

    Public Class Control
        Inherits FrameworkElement

        Public Property Background As Brush
        Public Property Foreground As Brush
        Public Property FontSize As Double = 11
        Public Property FontWeight As FontWeight
        Public Property IsEnabled As Boolean = True
    End Class

    <ContentProperty("Content")>
    Public Class ContentControl
        Inherits Control

        Public Property Content As Object
    End Class

    <ContentProperty("Content")>
    Public Class UserControl
        Inherits Control

        Public Property Content As UIElement
    End Class

    Public Class Button
        Inherits Primitives.ButtonBase
    End Class

    Public Class Slider
        Inherits Primitives.RangeBase

        Public Sub New()
            Maximum = 10
        End Sub
    End Class

    <ContentProperty("Inlines")>
    Public NotInheritable Class TextBlock
        Inherits FrameworkElement

        Private _text As String

        Public ReadOnly Property Inlines As New InlineCollection()
        Public Property Foreground As Brush
        Public Property FontSize As Double = 11
        Public Property FontWeight As FontWeight
        Public Property TextWrapping As TextWrapping
        Public Property TextAlignment As TextAlignment

        ''' <summary>The text set, or else the text of the runs the XAML gives.</summary>
        Public Property Text As String
            Get
                If _text IsNot Nothing Then Return _text
                Return String.Concat(Inlines.OfType(Of Run)().Select(Function(r) r.Text))
            End Get
            Set(ByVal value As String)
                _text = value
                ' Inlines stay empty once Text is set in this stub, while Silverlight's TextBlock
                ' then holds that text as a single Run.
                Inlines.Clear()
            End Set
        End Property
    End Class

    ''' <summary>Deep-zoom view. Its art is not drawn here.</summary>
    Public NotInheritable Class MultiScaleImage
        Inherits FrameworkElement

        Public Property Source As Uri
        ''' <summary>
        ''' ViewportWidth starts at 0 here, while Silverlight's MultiScaleImage starts at 1, so the
        ''' whole image fills the view.
        ''' </summary>
        Public Property ViewportWidth As Double
        Public Property ViewportOrigin As Point
    End Class

End Namespace

Namespace System.Windows.Controls.Primitives

    Public Class ButtonBase
        Inherits ContentControl

        Public Event Click As RoutedEventHandler

        ''' <summary>Stand-in: the plug-in delivers a click on this button.</summary>
        Public Sub RaiseClick()
            Application.Deliver(Sub() RaiseEvent Click(Me, New RoutedEventArgs()))
        End Sub
    End Class

    ''' <summary>
    ''' Keeps Value within Minimum..Maximum, and raises ValueChanged only when Value really changes.
    ''' </summary>
    Public Class RangeBase
        Inherits Control

        Private _minimum As Double
        Private _maximum As Double = 1
        Private _value As Double
        Private _requested As Double

        Public Property SmallChange As Double = 0.1

        Public Event ValueChanged As RoutedPropertyChangedEventHandler(Of Double)

        Public Property Minimum As Double
            Get
                Return _minimum
            End Get
            Set(ByVal value As Double)
                _minimum = value
                ' Raising Minimum past Maximum overwrites Maximum in this stub, so lowering
                ' Minimum again leaves Maximum raised; Silverlight's RangeBase remembers the
                ' Maximum that was asked for and goes back to it.
                If _maximum < value Then _maximum = value
                Coerce()
            End Set
        End Property

        Public Property Maximum As Double
            Get
                Return _maximum
            End Get
            Set(ByVal value As Double)
                _maximum = Math.Max(value, _minimum)
                Coerce()
            End Set
        End Property

        Public Property Value As Double
            Get
                Return _value
            End Get
            Set(ByVal value As Double)
                _requested = value
                Coerce()
            End Set
        End Property

        Private Sub Coerce()
            Dim oldValue As Double = _value
            _value = Math.Min(Math.Max(_requested, _minimum), _maximum)
            If _value <> oldValue Then
                ' The event args here carry no old or new value, whereas Silverlight's
                ' ValueChanged passes both the old and the new Value.
                Application.Deliver(Sub() RaiseEvent ValueChanged(Me, New RoutedPropertyChangedEventArgs(Of Double)()))
            End If
        End Sub
    End Class

End Namespace

Namespace System.Windows.Documents

    Public MustInherit Class Inline
        Inherits DependencyObject
    End Class

    <ContentProperty("Text")>
    Public NotInheritable Class Run
        Inherits Inline

        Public Property Text As String
    End Class

    Public NotInheritable Class InlineCollection
        Inherits Collection(Of Inline)
    End Class

End Namespace
