Imports System.ComponentModel.Composition
Imports Microsoft.Practices.Prism.MefExtensions.Modularity
Imports Microsoft.Practices.Prism.Modularity
Imports Microsoft.Practices.Prism.Regions

''' <summary>
''' Exported under the module name EmployeeModule, the name a catalog entry must use to find it.
''' </summary>
<ModuleExport(GetType(EmployeeModule))>
Public Class EmployeeModule
    Implements IModule

    <Import()>
    Public regionManager As IRegionManager

    Public Sub Initialize() Implements IModule.Initialize
        ' Registers by type, so View3 comes from the container, which needs its Export attribute.
        regionManager.RegisterViewWithRegion("MainContentRegion", GetType(View3))
    End Sub
End Class
