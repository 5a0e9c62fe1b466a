Imports System.Windows
Imports System.Windows.Controls

Partial Public Class App
    Inherits Application

    Public Sub New()

        InitializeComponent()

    End Sub

    Private Sub Application_Startup(o As Object, e As StartupEventArgs) Handles Me.Startup

        Dim bootstrapper As New QuickStartBootstrapper()
        bootstrapper.Run(True)

    End Sub

    Private Sub Application_Exit(o As Object, e As EventArgs) Handles Me.Exit
    End Sub

    Private Sub Application_UnhandledException(sender As Object, e As ApplicationUnhandledExceptionEventArgs) Handles Me.UnhandledException
        ' If the app is running outside of the debugger then report the exception using
        ' the browser's exception mechanism. On Internet Explorer this will display it 
        ' as a yellow alert icon in the status bar and Firefox will display a script error.
        If Not System.Diagnostics.Debugger.IsAttached Then

            ' NOTE: This will allow the application to continue running after an exception has been thrown
            ' but not handled. 
            ' For production applications this error handling should be replaced with something that will 
            ' report the error to the website and stop the application.
            e.Handled = True
            ' The report is queued on the dispatcher, so it runs after this handler has returned
            ' and the exception is already marked handled.
            Deployment.Current.Dispatcher.BeginInvoke(Sub() ReportErrorToDOM(e))
        End If
    End Sub

    Private Sub ReportErrorToDOM(e As ApplicationUnhandledExceptionEventArgs)
        ' Any failure while reporting is swallowed, so reporting never raises another exception.
        Try
            Dim errorMsg As String = e.ExceptionObject.Message + e.ExceptionObject.StackTrace
            ' Double quotes become single quotes and each CR LF pair becomes the two characters
            ' \n, so the text stays inside the double-quoted script literal below.
            errorMsg = errorMsg.Replace(""""c, "'"c).Replace(vbCrLf, "\n")

            System.Windows.Browser.HtmlPage.Window.Eval("throw new Error(""Unhandled Error in Silverlight Application " + errorMsg + """);")
        Catch
        End Try
    End Sub
End Class
