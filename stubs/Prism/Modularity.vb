' Stand-in for Prism 4's modularity: the XAML module catalog, the module export, and the module
' manager that "downloads" an on-demand module and initializes it through MEF on the dispatcher.
Imports System.ComponentModel.Composition
Imports System.ComponentModel.Composition.Hosting
Imports System.Runtime.ExceptionServices
Imports System.Windows
Imports System.Windows.Markup
Imports Microsoft.Practices.Prism.Modularity

Namespace Microsoft.Practices.Prism.Modularity

    Public Interface IModule
        Sub Initialize()
    End Interface

    Public Enum InitializationMode
        WhenAvailable
        OnDemand
    End Enum

    Public Class ModuleInfo
        Public Property ModuleName As String
        ''' <summary>The module class's assembly-qualified name.</summary>
        Public Property ModuleType As String
        Public Property InitializationMode As InitializationMode
    End Class

    Public Interface IModuleCatalog
        ReadOnly Property Modules As IEnumerable(Of ModuleInfo)
    End Interface

    <ContentProperty("Items")>
    Public Class ModuleCatalog
        Implements IModuleCatalog
        Public ReadOnly Property Items As New List(Of ModuleInfo)

        Public ReadOnly Property Modules As IEnumerable(Of ModuleInfo) Implements IModuleCatalog.Modules
            Get
                Return Items
            End Get
        End Property

        Public Shared Function CreateFromXaml(builderResourceUri As Uri) As ModuleCatalog
            Dim catalog As New ModuleCatalog()
            Application.LoadComponent(catalog, builderResourceUri)
            Return catalog
        End Function
    End Class

    ''' <summary>
    ''' Carries nothing here, unlike Prism's, which reports the module and the bytes received and
    ''' expected.
    ''' </summary>
    Public Class ModuleDownloadProgressChangedEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Lacks Prism's IsErrorHandled, so no handler can stop the rethrow in Load.
    ''' </summary>
    Public Class LoadModuleCompletedEventArgs
        Inherits EventArgs
        Public ReadOnly Property ModuleInfo As ModuleInfo
        Public ReadOnly Property [Error] As Exception

        Public Sub New(moduleInfo As ModuleInfo, [error] As Exception)
            Me.ModuleInfo = moduleInfo
            Me.Error = [error]
        End Sub
    End Class

    Public Interface IModuleManager
        Sub LoadModule(moduleName As String)
        Event ModuleDownloadProgressChanged As EventHandler(Of ModuleDownloadProgressChangedEventArgs)
        Event LoadModuleCompleted As EventHandler(Of LoadModuleCompletedEventArgs)
    End Interface

    Public Class ModuleManager
        Implements IModuleManager
        Private ReadOnly catalog As IModuleCatalog
        Private ReadOnly aggregateCatalog As AggregateCatalog
        Private ReadOnly container As CompositionContainer
        Public Event ModuleDownloadProgressChanged As EventHandler(Of ModuleDownloadProgressChangedEventArgs) Implements IModuleManager.ModuleDownloadProgressChanged
        Public Event LoadModuleCompleted As EventHandler(Of LoadModuleCompletedEventArgs) Implements IModuleManager.LoadModuleCompleted

        Public Sub New(catalog As IModuleCatalog, aggregateCatalog As AggregateCatalog, container As CompositionContainer)
            Me.catalog = catalog
            Me.aggregateCatalog = aggregateCatalog
            Me.container = container
        End Sub

        ''' <summary>
        ''' A module that is already loaded is loaded and initialized again here, since no module
        ''' state is kept, unlike Prism, which loads each module once.
        ''' </summary>
        Public Sub LoadModule(moduleName As String) Implements IModuleManager.LoadModule
            Dim info = catalog.Modules.FirstOrDefault(Function(m) m.ModuleName = moduleName)
            ' An unknown name throws InvalidOperationException here, where Prism throws
            ' ModuleNotFoundException.
            If info Is Nothing Then Throw New InvalidOperationException("The module catalog holds no module named " & moduleName)
            RaiseEvent ModuleDownloadProgressChanged(Me, New ModuleDownloadProgressChangedEventArgs())
            Deployment.Current.Dispatcher.BeginInvoke(Sub() Load(info))
        End Sub

        ''' <summary>
        ''' The "download" is done: the module's assembly joins the catalog and the module is created through MEF.
        ''' A failure is reported through LoadModuleCompleted, then thrown.
        ''' </summary>
        Private Sub Load(info As ModuleInfo)
            Dim [error] As Exception = Nothing
            Try
                aggregateCatalog.Catalogs.Add(New AssemblyCatalog(Type.GetType(info.ModuleType, True).Assembly))
                container.GetExports(Of IModule, IDictionary(Of String, Object))().First(Function(m) m.Metadata("ModuleName") = info.ModuleName).Value.Initialize()
            Catch ex As Exception
                [error] = ex
            End Try
            RaiseEvent LoadModuleCompleted(Me, New LoadModuleCompletedEventArgs(info, [error]))
            If [error] IsNot Nothing Then ExceptionDispatchInfo.Capture([error]).Throw()
        End Sub
    End Class

End Namespace

Namespace Microsoft.Practices.Prism.MefExtensions.Modularity

    ''' <summary>Exports the class as an IModule whose metadata names the module (the type's name).</summary>
    <MetadataAttribute, AttributeUsage(AttributeTargets.Class)>
    Public Class ModuleExportAttribute
        Inherits ExportAttribute
        Public ReadOnly Property ModuleName As String

        Public Sub New(moduleType As Type)
            MyBase.New(GetType(IModule))
            ModuleName = moduleType.Name
        End Sub
    End Class

End Namespace
