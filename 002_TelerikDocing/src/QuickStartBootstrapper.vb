' Starts the app with Prism's MEF bootstrapper. It adds this assembly to the MEF catalog and reads
' module definitions from a XAML resource. It then resolves the Shell export from the container
' and shows it as the root visual.
Imports System.ComponentModel.Composition
Imports System.ComponentModel.Composition.Hosting
Imports System.ComponentModel.Composition.Primitives
Imports System.Windows.Controls
Imports Microsoft.Practices.Prism
Imports Microsoft.Practices.Prism.MefExtensions
Imports Microsoft.Practices.Prism.Modularity
Imports System.Windows

Public Class QuickStartBootstrapper
    Inherits MefBootstrapper

    Private Const ModuleCatalogUri As String = "/TelerikDocing;component/ModulesCatalog.xaml"

    Protected Overrides Sub ConfigureAggregateCatalog()
        MyBase.ConfigureAggregateCatalog()
        ' Without this assembly in the catalog, GetExportedValue(Of Shell) in CreateShell would
        ' find no export.
        AggregateCatalog.Catalogs.Add(New AssemblyCatalog(GetType(QuickStartBootstrapper).Assembly))
    End Sub

    Protected Overrides Function CreateModuleCatalog() As IModuleCatalog
        Return Microsoft.Practices.Prism.Modularity.ModuleCatalog.CreateFromXaml(New Uri(ModuleCatalogUri, UriKind.Relative))

    End Function

    Protected Overrides Function CreateShell() As DependencyObject
        Return Me.Container.GetExportedValue(Of Shell)()

    End Function

    Protected Overrides Sub InitializeShell()
        MyBase.InitializeShell()
        ' Silverlight lets RootVisual be set only once, so the shell stays the page content for
        ' the app's lifetime.
        App.Current.RootVisual = CType(Me.Shell, UIElement)
    End Sub


End Class
