' Prism module exported through MEF. When it is initialized, it uses the MEF-imported region
' manager to register View2 with the region named MainContentRegion.
Imports System.ComponentModel.Composition
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Media.Animation
Imports Microsoft.Practices.Prism.MefExtensions.Modularity
Imports Microsoft.Practices.Prism.Modularity
Imports Microsoft.Practices.Prism.Regions

<ModuleExport(GetType(LocationModule))> _
   Public Class LocationModule
    Implements IModule

    <Import()> _
    Public regionManager As IRegionManager

    Public Sub Initialize() Implements IModule.Initialize
        ' Registering by type defers creating View2 until that region appears.
        regionManager.RegisterViewWithRegion("MainContentRegion", GetType(View2))
    End Sub

End Class
