' Example host: plays the web page and the Silverlight plug-in that show the designer. It defines
' the page's script functions the designer calls, serves the application's own folder, starts App
' with the init parameters given on the command line (as the page's initParams, e.g. mode=5
' devmode=1), then closes it. An error the application reports to the page is printed to standard
' error and makes the exit code 1.
Imports System.Windows.Browser

Module Program

    Function Main(ByVal args() As String) As Integer
        Dim scriptErrors As Integer = 0

        HtmlPage.Window.SetProperty("UpdateBlazon", New ScriptObject(Function(a) Report("UpdateBlazon", a)))
        HtmlPage.Window.SetProperty("SetShieldChanges", New ScriptObject(Function(a) Report("SetShieldChanges", a)))
        HtmlPage.Window.SetProperty("ResetShieldChanges", New ScriptObject(Function(a) Report("ResetShieldChanges", a)))
        HtmlPage.Window.SetProperty("eval", New ScriptObject(Function(a)
                                                                 Console.Error.WriteLine(a(0))
                                                                 scriptErrors += 1
                                                                 Return Nothing
                                                             End Function))

        IO.Directory.SetCurrentDirectory(AppContext.BaseDirectory)
        Dim initParams As New Dictionary(Of String, String)
        For Each arg As String In args
            Dim pair() As String = arg.Split("="c, 2)
            initParams(pair(0)) = If(pair.Length > 1, pair(1), "")
        Next

        Dim app As New ShieldDesigner.App()
        app.Start(initParams)
        app.Stop()
        Return If(scriptErrors > 0, 1, 0)
    End Function

    Private Function Report(ByVal name As String, ByVal args() As Object) As Object
        Console.WriteLine(name & "(" & String.Join(", ", args.Select(Function(a) """" & CStr(a) & """")) & ")")
        Return Nothing
    End Function

End Module
