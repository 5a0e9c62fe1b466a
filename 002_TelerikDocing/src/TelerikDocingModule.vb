' Holds the region name constants used by the shell and modules, and a MEF-exported Prism module
' that registers View1 with the main content region when initialized.
Imports System.ComponentModel.Composition
Imports Microsoft.Practices.Prism.Modularity
Imports Microsoft.Practices.Prism.MefExtensions.Modularity
Imports Microsoft.Practices.Prism.Regions
Public NotInheritable Class RegionNames
    Public Const MainContentRegion As String = "MainContentRegion"
    Public Const MainNavigationRegion As String = "MainNavigationRegion"
    Public Const HeaderRegion As String = "HeaderRegion"
    Public Const FooterRegion As String = "FooterRegion"
End Class

<ModuleExport(GetType(TelerikDocingModule))>
Public Class TelerikDocingModule
    Implements IModule
    <Import()>
    Public regionManager As IRegionManager

    ''' <summary>
    ''' The module manager calls Initialize after MEF has set regionManager through its Import, so
    ''' the field is ready here.
    ''' </summary>
    Public Sub Initialize() Implements IModule.Initialize
        Me.regionManager.RegisterViewWithRegion(RegionNames.MainContentRegion, GetType(View1))
    End Sub
End Class
