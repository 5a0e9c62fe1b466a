Imports System.IO
Imports System.Windows
Imports Xunit

Public Class ErrorReportTests
    ''' <summary>
    ''' The report must begin with this text: the message say "hi" followed by CRLF and then bye
    ''' appears with its double quotes turned into single quotes and the line break written as \n.
    ''' </summary>
    Private Const Expected = "throw new Error(""Unhandled Error in Silverlight Application say 'hi'\nbye"

    ''' <summary>What the page's script gets when queued work throws in the started app.</summary>
    Private Shared Function ReportOf(app As Application) As String
        PluginRuntime.Start(app)
        Dim report As New StringWriter(), standardError = Console.Error
        ' Redirects Console.Error so the report can be captured and returned.
        Console.SetError(report)
        Try
            Deployment.Current.Dispatcher.BeginInvoke(Sub() Throw New InvalidOperationException("say ""hi""" & vbCrLf & "bye"))
            PluginRuntime.RunQueuedWork()
        Finally
            ' Restores the original stream even when queued work throws, so later tests still
            ' write to the real error output.
            Console.SetError(standardError)
        End Try
        Return report.ToString()
    End Function

    <Fact>
    Public Sub LocationModuleAppReportsToThePage()
        Assert.StartsWith(Expected, ReportOf(New LocationModule.App()))
    End Sub

    <Fact>
    Public Sub ShellAppReportsToThePage()
        Assert.StartsWith(Expected, ReportOf(New TelerikDocing.App()))
    End Sub
End Class
