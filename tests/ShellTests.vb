Imports System.Windows
Imports System.Windows.Controls
Imports Telerik.Windows.Controls
Imports Xunit

Public Class ShellTests
    Private Shared Function StartShell() As TelerikDocing.Shell
        PluginRuntime.Start(New TelerikDocing.App())
        Return Assert.IsType(Of TelerikDocing.Shell)(Application.Current.RootVisual)
    End Function

    Private Shared Function MainContent(shell As TelerikDocing.Shell) As Object
        Return CType(shell.FindName("mainContent"), ContentControl).Content
    End Function

    <Fact>
    Public Sub StartShowsView1AndTheMenu()
        Dim shell = StartShell()

        Assert.IsType(Of TelerikDocing.View1)(MainContent(shell))
        Dim menu = CType(shell.FindName("RadTreeViewLeftMenu"), RadTreeView)
        Assert.Equal(Of Object)({"Item 1", "Location", "Employee"}, menu.Items.Cast(Of RadTreeViewItem)().Select(Function(item) item.Header))
    End Sub
End Class
