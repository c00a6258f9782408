' Stand-in for Silverlight (System.Windows.Browser): the bridge to the web page. The page's
' script functions and window properties are ScriptObjects the host sets; Eval hands the script to
' the window's eval function, as a browser does.
Imports System.Collections.Generic

Namespace System.Windows.Browser

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class ScriptableTypeAttribute
        Inherits Attribute
    End Class

    <AttributeUsage(AttributeTargets.Method Or AttributeTargets.Property Or AttributeTargets.Event)>
    Public NotInheritable Class ScriptableMemberAttribute
        Inherits Attribute
    End Class

    Public Class ScriptObject
        Private ReadOnly _function As Func(Of Object(), Object)
        Private ReadOnly _properties As New Dictionary(Of String, Object)

        Protected Sub New()
        End Sub

        ''' <summary>Stand-in: a script function of the page.</summary>
        Public Sub New(ByVal scriptFunction As Func(Of Object(), Object))
            _function = scriptFunction
        End Sub

        Public Function InvokeSelf(ByVal ParamArray args() As Object) As Object
            If _function Is Nothing Then Throw New InvalidOperationException("The script object is not a function.")
            Return _function(args)
        End Function

        ''' <summary>Nothing where the page defines no such property, as script's undefined.</summary>
        Public Function GetProperty(ByVal name As String) As Object
            Dim value As Object = Nothing
            _properties.TryGetValue(name, value)
            Return value
        End Function

        Public Sub SetProperty(ByVal name As String, ByVal value As Object)
            _properties(name) = value
        End Sub
    End Class

    Public NotInheritable Class HtmlWindow
        Inherits ScriptObject

        Public Function Eval(ByVal code As String) As Object
            Return CType(GetProperty("eval"), ScriptObject).InvokeSelf(code)
        End Function
    End Class

    Public NotInheritable Class HtmlPage
        Private Shared ReadOnly _scriptableObjects As New Dictionary(Of String, Object)

        Public Shared ReadOnly Property Window As New HtmlWindow()

        Public Shared Sub RegisterScriptableObject(ByVal scriptKey As String, ByVal instance As Object)
            _scriptableObjects(scriptKey) = instance
        End Sub

        ''' <summary>Stand-in: the objects the page's script reaches by the key they were registered under.</summary>
        Public Shared Function GetScriptableObject(ByVal scriptKey As String) As Object
            Dim instance As Object = Nothing
            _scriptableObjects.TryGetValue(scriptKey, instance)
            Return instance
        End Function
    End Class

End Namespace
