Imports System.Globalization
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports Telerik.Windows.Controls
Imports Xunit

Public Class ShellTests
    ''' <summary>
    ''' Starts a new App for each test and checks that its root visual is the Shell, so each test
    ''' begins from the start-up state.
    ''' </summary>
    Private Shared Function StartShell() As TelerikDocing.Shell
        PluginRuntime.Start(New TelerikDocing.App())
        Return Assert.IsType(Of TelerikDocing.Shell)(Application.Current.RootVisual)
    End Function

    ''' <summary>
    ''' The ContentControl named mainContent holds the view that is shown at the moment.
    ''' </summary>
    Private Shared Function MainContent(shell As TelerikDocing.Shell) As Object
        Return CType(shell.FindName("mainContent"), ContentControl).Content
    End Function

    Private Shared Function Busy(shell As TelerikDocing.Shell) As Boolean
        Return CType(shell.FindName("MainContentBusyIndicator"), RadBusyIndicator).IsBusy
    End Function

    <Fact>
    Public Sub StartShowsView1AndTheMenu()
        Dim shell = StartShell()

        Assert.IsType(Of TelerikDocing.View1)(MainContent(shell))
        Dim menu = CType(shell.FindName("RadTreeViewLeftMenu"), RadTreeView)
        ' The headers must match in this exact order, which is the order of the menu items.
        Assert.Equal(Of Object)({"Item 1", "Location", "Employee"}, menu.Items.Cast(Of RadTreeViewItem)().Select(Function(item) item.Header))
    End Sub

    <Fact>
    Public Sub Item1ShowsView1AgainAndSetsTheShortDatePattern()
        Dim shell = StartShell()
        ' Shows View2 first and runs the queued loading, so the later View1 can only come from the
        ' Item 1 click.
        PluginRuntime.Click("Location")
        PluginRuntime.RunQueuedWork()
        ' Sets the invariant culture first, so the dd-MMM-yyyy pattern checked below can only have
        ' been set by the Item 1 click.
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture

        Assert.True(PluginRuntime.Click("Item 1"))

        Assert.IsType(Of TelerikDocing.View1)(MainContent(shell))
        Assert.Equal("dd-MMM-yyyy", CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)
    End Sub

    <Fact>
    Public Sub LocationLoadsItsModuleOnceAndShowsView2()
        Dim shell = StartShell()

        PluginRuntime.Click("Location")
        ' The indicator turns on as soon as the click happens; it turns off only after the queued
        ' work has run.
        Assert.True(Busy(shell))
        PluginRuntime.RunQueuedWork()
        Assert.False(Busy(shell))
        Assert.IsType(Of LocationModule.View2)(MainContent(shell))

        ' On the second click the module is already loaded: the indicator stays off and View2 is
        ' shown without running any queued work.
        PluginRuntime.Click("Location")
        Assert.False(Busy(shell))
        Assert.IsType(Of LocationModule.View2)(MainContent(shell))
    End Sub

    <Fact>
    Public Sub EmployeeTurnsTheIndicatorOnThenShowsView3()
        Dim shell = StartShell()

        ' Employee behaves the same way as the first Location click: busy until RunQueuedWork,
        ' then View3 is shown.
        PluginRuntime.Click("Employee")
        Assert.True(Busy(shell))
        PluginRuntime.RunQueuedWork()

        Assert.False(Busy(shell))
        Assert.IsType(Of EmployeeModule.View3)(MainContent(shell))
    End Sub
End Class
