' The browser plug-in's part of the Silverlight stand-in, for the host and the tests: starts an
' application, shows its root visual as indented text, routes a click, runs queued work, hands an
' exception that escaped to Application.UnhandledException and raises Exit.
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Text

Namespace System.Windows

    Public NotInheritable Class PluginRuntime

        Public Shared Sub Start(app As Application)
            Deployment.Current.Dispatcher.Queue.Clear()
            Guard(AddressOf app.OnStartup)
            RunQueuedWork()
        End Sub

        ''' <summary>Clicks the element whose Header is the given text; False where there is none.</summary>
        Public Shared Function Click(header As String) As Boolean
            Dim target = Find(Application.Current.RootVisual, header)
            If target Is Nothing Then Return False
            Guard(AddressOf target.OnClick)
            Return True
        End Function

        Public Shared Sub RunQueuedWork()
            Dim queue = Deployment.Current.Dispatcher.Queue
            Do While queue.Count > 0
                Guard(queue.Dequeue())
            Loop
        End Sub

        Public Shared Sub [Exit]()
            Application.Current.OnExit()
        End Sub

        Public Shared Function Screen() As String
            Dim text As New StringBuilder()
            Show(Application.Current.RootVisual, 0, text)
            Return text.ToString()
        End Function

        ''' <summary>An exception left unhandled by Application.UnhandledException ends the application.</summary>
        Private Shared Sub Guard(work As Action)
            Try
                work()
            Catch ex As Exception
                If TypeOf ex Is TargetInvocationException Then ex = ex.InnerException
                Dim e As New ApplicationUnhandledExceptionEventArgs(ex, False)
                Application.Current.OnUnhandledException(e)
                If Not e.Handled Then ExceptionDispatchInfo.Capture(ex).Throw()
            End Try
        End Sub

        Private Shared Function Children(element As Object) As IEnumerable(Of Object)
            Dim content = XamlLoader.ContentProperty(element.GetType())?.GetValue(element)
            If TypeOf content Is IEnumerable AndAlso Not TypeOf content Is String Then Return CType(content, IEnumerable).Cast(Of Object)()
            Return If(TypeOf content Is DependencyObject, {content}, {})
        End Function

        Private Shared Sub Show(element As Object, depth As Integer, text As StringBuilder)
            If element Is Nothing Then Return
            text.Append(" "c, depth * 2).AppendLine(element.ToString())
            For Each child In Children(element)
                Show(child, depth + 1, text)
            Next
        End Sub

        Private Shared Function Find(element As Object, header As String) As UIElement
            If element Is Nothing Then Return Nothing
            If Equals(element.GetType().GetProperty("Header")?.GetValue(element), header) Then Return element
            Return Children(element).Select(Function(child) Find(child, header)).FirstOrDefault(Function(found) found IsNot Nothing)
        End Function
    End Class

End Namespace
