' Stand-ins for Silverlight's application object, its dispatcher, the browser's script window and the
' designer flag. The stand-in runtime (PluginRuntime) raises the application's events.
Namespace System.Windows

    Public Class Application
        Public Shared Property Current As Application
        Public Property RootVisual As UIElement
        Public ReadOnly Property Resources As New ResourceDictionary
        Public Event Startup(sender As Object, e As StartupEventArgs)
        Public Event [Exit](sender As Object, e As EventArgs)
        Public Event UnhandledException(sender As Object, e As ApplicationUnhandledExceptionEventArgs)

        Public Sub New()
            Current = Me
        End Sub

        ''' <summary>Builds the XAML resource that the URI names ("/Assembly;component/path") onto the component.</summary>
        Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
            XamlLoader.Load(component, resourceLocator)
        End Sub

        Friend Sub OnStartup()
            RaiseEvent Startup(Me, New StartupEventArgs())
        End Sub

        Friend Sub OnExit()
            RaiseEvent [Exit](Me, EventArgs.Empty)
        End Sub

        Friend Sub OnUnhandledException(e As ApplicationUnhandledExceptionEventArgs)
            RaiseEvent UnhandledException(Me, e)
        End Sub
    End Class

    Public Class StartupEventArgs
        Inherits EventArgs
    End Class

    Public Class ApplicationUnhandledExceptionEventArgs
        Inherits EventArgs
        Public ReadOnly Property ExceptionObject As Exception
        Public Property Handled As Boolean

        Public Sub New(ext As Exception, handled As Boolean)
            ExceptionObject = ext
            Me.Handled = handled
        End Sub
    End Class

    Public Class Deployment
        Public Shared ReadOnly Property Current As New Deployment
        Public ReadOnly Property Dispatcher As New Threading.Dispatcher
    End Class

End Namespace

Namespace System.Windows.Threading

    ''' <summary>Queues work that the stand-in runtime runs after the input it is handling.</summary>
    Public Class Dispatcher
        Friend ReadOnly Queue As New Queue(Of Action)

        Public Sub BeginInvoke(a As Action)
            Queue.Enqueue(a)
        End Sub

        Public Sub BeginInvoke(d As [Delegate], ParamArray args As Object())
            Queue.Enqueue(Sub() d.DynamicInvoke(args))
        End Sub
    End Class

End Namespace

Namespace System.Windows.Browser

    Public NotInheritable Class HtmlPage
        Public Shared ReadOnly Property Window As New HtmlWindow
    End Class

    ''' <summary>The browser's stand-in: each script it is given is written to standard error.</summary>
    Public Class HtmlWindow
        Public Function Eval(code As String) As Object
            Console.Error.WriteLine(code)
            Return Nothing
        End Function
    End Class

End Namespace

Namespace System.ComponentModel

    Public NotInheritable Class DesignerProperties
        ''' <summary>False: no design tool runs here.</summary>
        Public Shared ReadOnly Property IsInDesignTool As Boolean
    End Class

End Namespace
