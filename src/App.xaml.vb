Imports System.Windows

Partial Public Class App
    Inherits Application
    Private _ShieldMode As Integer = 0   '0 = full designer, 1 = reading mode, 2 = user entry mode
    Private _DevMode As Boolean = False
    Private _contentLoaded As Boolean

    Public ReadOnly Property ShieldMode() As Integer
        Get
            Return _ShieldMode
        End Get
    End Property

    Public ReadOnly Property DevMode() As Boolean
        Get
            Return _DevMode
        End Get
    End Property

    Public Sub New()
        Me.InitializeComponent()

    End Sub

    ''' <summary>
    ''' Loads App.xaml onto this application.
    ''' </summary>
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Application.LoadComponent(Me, New System.Uri("/ShieldDesigner;component/App.xaml", System.UriKind.Relative))
    End Sub

    ' Executes when the application is launched 
    Private Sub Application_Startup(ByVal o As Object, ByVal e As StartupEventArgs) Handles Me.Startup

        ' Convert.ToInt32 throws FormatException on non-numeric text. The number is not
        ' range-checked, so values outside 0 to 2 are kept as given.
        If e.InitParams.ContainsKey("mode") Then _ShieldMode = Convert.ToInt32(e.InitParams("mode"))
        ' Only the presence of the key counts and its value is ignored, so devmode=false still
        ' turns dev mode on.
        If e.InitParams.ContainsKey("devmode") Then _DevMode = True
        ' Created after the parameters are read, so ShieldMode and DevMode already hold their
        ' startup values while Page is built.
        Me.RootVisual = New Page()

    End Sub

    ' Executes when the application is closed 
    Private Sub Application_Exit(ByVal o As Object, ByVal e As EventArgs) Handles Me.Exit

    End Sub

    ' This code will display an unhandled exception to the end user. It is generally 
    ' a good idea to not display the exception in a production environment.

    ' Executes then an Unhandled Exeption occurs
    Private Sub Application_UnhandledException(ByVal sender As Object, ByVal e As System.Windows.ApplicationUnhandledExceptionEventArgs) Handles Me.UnhandledException
        ' If the app is running outside of the debugger then report the exception using

        ' the browser's exception mechanism. On IE this will display it a yellow alert 

        ' icon in the status bar and Firefox will display a script error.
        If Not System.Diagnostics.Debugger.IsAttached Then
            ' Marking it handled keeps the application running. Under a debugger it is left
            ' unhandled, so the debugger breaks on it.
            e.Handled = True

            ' Reporting is queued on the dispatcher rather than run inside this handler, and the
            ' event arguments are passed along to it.
            Deployment.Current.Dispatcher.BeginInvoke(
                New Action(Of ApplicationUnhandledExceptionEventArgs)(AddressOf ReportErrorToDOM), e)
        End If

    End Sub

    ' This code is copied from http://www.gotdotnet.com/Community/UserSamples/
    Private Sub ReportErrorToDOM(ByVal e As ApplicationUnhandledExceptionEventArgs)

        Try ' Note: to any developers seeing a silent ignore in the code below,
            ' Depending on the circumstance in which you run this code,
            ' you might not want to ignore the error. This code is

            ' designed to catch a NotImplementedException with Silverlight 1.0,

            ' which is not the case for Silverlight 2.0 which is now in Beta.

            ' Therefore, if you're reading this before that release has been

            ' made available to MSDN, please change this code to not silently

            ' swallow all exceptions.

            Dim errorMsg As String = e.ExceptionObject.Message + e.ExceptionObject.StackTrace

            ' Backslashes are doubled, double quotes become single quotes and each line break
            ' (CRLF, LF or CR) becomes the two characters \n, so the text fits inside the
            ' double-quoted script string below.
            errorMsg = errorMsg.Replace("\", "\\").Replace(""""c, "'"c).Replace(ControlChars.CrLf, "\n").Replace(ControlChars.Lf, "\n").Replace(ControlChars.Cr, "\n")

            System.Windows.Browser.HtmlPage.Window.Eval("throw new Error(""Unhandled Error in Silverlight 2 Application " + errorMsg + """);")


        Catch ex As Exception

        End Try
    End Sub
End Class
