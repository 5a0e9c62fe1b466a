' Stand-in for Prism 4's MEF bootstrapper: builds the module catalog, the MEF container with Prism's
' services, the shell and its regions, then initializes the modules that are not loaded on demand.
Imports System.ComponentModel.Composition
Imports System.ComponentModel.Composition.Hosting
Imports System.Windows
Imports Microsoft.Practices.Prism.Events
Imports Microsoft.Practices.Prism.Modularity
Imports Microsoft.Practices.Prism.Regions

Namespace Microsoft.Practices.Prism.MefExtensions

    Public MustInherit Class MefBootstrapper
        Protected Property AggregateCatalog As AggregateCatalog
        Protected Property Container As CompositionContainer
        Protected Property Shell As DependencyObject

        ''' <summary>
        ''' runWithDefaultConfiguration is ignored here, unlike Prism, where False skips registering
        ''' Prism's default services.
        ''' </summary>
        Public Sub Run(runWithDefaultConfiguration As Boolean)
            Dim catalog = CreateModuleCatalog()
            AggregateCatalog = New AggregateCatalog()
            ConfigureAggregateCatalog()
            Container = New CompositionContainer(AggregateCatalog)
            Dim regionManager As New RegionManager(Container)
            Dim services As New CompositionBatch()
            services.AddExportedValue(Of IRegionManager)(regionManager)
            services.AddExportedValue(Of IEventAggregator)(New EventAggregator())
            services.AddExportedValue(Of IModuleCatalog)(catalog)
            services.AddExportedValue(Of IModuleManager)(New ModuleManager(catalog, AggregateCatalog, Container))
            Container.Compose(services)
            Shell = CreateShell()
            RegionManager.SetRegionManager(Shell, regionManager)
            InitializeShell()
            For Each exported In Container.GetExports(Of IModule, IDictionary(Of String, Object))()
                Dim name = exported.Metadata("ModuleName")
                If Not catalog.Modules.Any(Function(m) m.ModuleName = name AndAlso m.InitializationMode = InitializationMode.OnDemand) Then exported.Value.Initialize()
            Next
        End Sub

        Protected Overridable Function CreateModuleCatalog() As IModuleCatalog
            Return New ModuleCatalog()
        End Function

        Protected Overridable Sub ConfigureAggregateCatalog()
        End Sub

        Protected MustOverride Function CreateShell() As DependencyObject

        Protected Overridable Sub InitializeShell()
        End Sub
    End Class

End Namespace

Namespace Microsoft.Practices.Prism.Events

    ''' <summary>Imported by the parts' views and never called.</summary>
    Public Interface IEventAggregator
    End Interface

    ''' <summary>
    ''' Has no GetEvent, unlike Prism's EventAggregator.
    ''' </summary>
    Public Class EventAggregator
        Implements IEventAggregator
    End Class

End Namespace
