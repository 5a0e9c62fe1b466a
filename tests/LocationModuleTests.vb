Imports System.Windows
Imports System.Windows.Controls
Imports Xunit

' The stand-in runtime is one per process: tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class LocationModuleTests
    <Fact>
    Public Sub OwnAppShowsMainPage()
        PluginRuntime.Start(New LocationModule.App())

        Dim page = Assert.IsType(Of LocationModule.MainPage)(Application.Current.RootVisual)
        Assert.IsType(Of Grid)(page.FindName("LayoutRoot"))
    End Sub
End Class
