' Shell hosts the main content region and loads feature modules on demand from the left tree menu.
' Each click reaches NavigateToSelectedItem, which reapplies the short date pattern and picks a
' view from the selected item's name. View1 is navigated to directly; for View2 and View3 it first
' asks the Prism module manager to load LocationModule or EmployeeModule if that name isn't
' recorded yet, and stores the target view in SelectedNode. The module manager events, wired once
' imports are satisfied, show the busy indicator during download and navigate to SelectedNode when
' loading completes.
Imports System.ComponentModel
Imports System.ComponentModel.Composition
Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Practices.Prism.Events
Imports Microsoft.Practices.Prism.Modularity
Imports Microsoft.Practices.Prism.Regions
Imports Telerik.Windows
Imports System.Globalization
Imports System.Threading

<Export()>
Partial Public Class Shell
    Inherits UserControl
    Implements INotifyPropertyChanged, IPartImportsSatisfiedNotification
    <Import()>
    Public regionManager As IRegionManager
    <Import()>
    Public eventAggregator As IEventAggregator
    <Import(AllowRecomposition:=False)>
    Public ModuleManager As IModuleManager

    ''' <summary>
    ''' Module names whose load was requested. A name is added when LoadModule is called, not when
    ''' loading finishes, so each module is requested only once. A failed load takes its name out again.
    ''' </summary>
    Private LoadedModuleList As New List(Of LoadedModule)

    Public Sub OnImportsSatisfied() Implements IPartImportsSatisfiedNotification.OnImportsSatisfied

        ' Removing before adding keeps exactly one subscription per event even if this callback
        ' runs more than once.
        RemoveHandler Me.ModuleManager.ModuleDownloadProgressChanged, AddressOf ModuleManager_ModuleDownloadProgressChanged
        RemoveHandler Me.ModuleManager.LoadModuleCompleted, AddressOf ModuleManager_LoadModuleCompleted

        AddHandler Me.ModuleManager.ModuleDownloadProgressChanged, AddressOf ModuleManager_ModuleDownloadProgressChanged
        AddHandler Me.ModuleManager.LoadModuleCompleted, AddressOf ModuleManager_LoadModuleCompleted
    End Sub
    Private Sub ModuleManager_ModuleDownloadProgressChanged(ByVal sender As Object, ByVal e As ModuleDownloadProgressChangedEventArgs)
        ' The indicator is cleared again in ModuleManager_LoadModuleCompleted.
        If MainContentBusyIndicator.IsBusy = False Then
            MainContentBusyIndicator.IsBusy = True
        End If
    End Sub

    ''' <summary>
    ''' Navigates to the view recorded in SelectedNode when the load was started. After a failed load
    ''' the module can be requested again; the error is left to the application's handler.
    ''' </summary>
    Private Sub ModuleManager_LoadModuleCompleted(ByVal sender As Object, ByVal e As LoadModuleCompletedEventArgs)
        MainContentBusyIndicator.IsBusy = False
        If e.Error IsNot Nothing Then
            LoadedModuleList.RemoveAll(Function(m) m.ModuleName = e.ModuleInfo.ModuleName)
            Return
        End If
        ' SelectedNode holds the view name set when the load began, for example "View3" after an
        ' EmployeeModule request.
        regionManager.RequestNavigate(RegionNames.MainContentRegion, SelectedNode)
    End Sub

    ''' <summary>
    ''' MEF calls this constructor with the region manager, so it is usable here before property
    ''' imports arrive.
    ''' </summary>
    <ImportingConstructor()>
    Public Sub New(regionManager As IRegionManager)
        MyBase.New()
        Me.regionManager = regionManager
        Me.InitializeComponent()
        ' View1 is registered at construction so the main content region has a view before any
        ' menu click.
        Me.regionManager.RegisterViewWithRegion(RegionNames.MainContentRegion, GetType(View1))
    End Sub
    Private Sub Shell_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded


    End Sub
    Public Sub ThemeChanged(ThemeChange As String)

    End Sub
    Public Sub LanguageChanged(ByVal languageCode As String)

    End Sub
    Public Sub DateFormatChanged(ByVal DateFormat As String)

    End Sub

    <Import()>
    Public Property NavigationViewModel() As NavigationViewModel
        Get
            ' NavigateToSelectedItem reads this without a check, so DataContext must hold a
            ' NavigationViewModel before the menu is used.
            Return TryCast(Me.DataContext, NavigationViewModel)
        End Get
        Set(value As NavigationViewModel)
            Me.DataContext = value
        End Set
    End Property
    Private SelectedNode As String
    Private Sub RadTreeViewLeftMenu_ItemClick(ByVal sender As Object, ByVal e As Telerik.Windows.RadRoutedEventArgs)
        NavigateToSelectedItem()
    End Sub
    Public Sub NavigateToSelectedItem()
        ' The following code fixes an issue where items were added to the region manager when they were not created from it.
        If regionManager.Regions.ContainsRegionWithName(RegionNames.MainContentRegion) = False Then
            ' Attaching the manager to mainContent lets Prism create the region there when the
            ' manager doesn't know it yet.
            mainContent.SetValue(Microsoft.Practices.Prism.Regions.RegionManager.RegionManagerProperty, regionManager)
        End If
        'To Avoid a bug with the date and the DateBetweenValidation Attribute
        Dim objCultureInfo As Globalization.CultureInfo = CultureInfo.CurrentCulture.Clone()
        objCultureInfo.DateTimeFormat.ShortDatePattern = Constants.DateFormat
        Thread.CurrentThread.CurrentCulture = objCultureInfo


        ' Clearing the flag here means the busy state only persists through a module load started
        ' below.
        If MainContentBusyIndicator.IsBusy Then
            MainContentBusyIndicator.IsBusy = False
        End If

        If Not IsNothing(Me.NavigationViewModel.CurrentSelectedItem) Then
            ' Items whose Name matches none of the three tree entries cause no navigation.
            If Me.NavigationViewModel.CurrentSelectedItem.Name.ToString = "TreeView1" Then
                regionManager.RequestNavigate(RegionNames.MainContentRegion, "View1")
            ElseIf Me.NavigationViewModel.CurrentSelectedItem.Name.ToString = "TreeView2" Then
                If Not ModuleAlreadyLoaded("LocationModule") Then
                    Me.ModuleManager.LoadModule("LocationModule")
                    Me.LoadedModuleList.Add(New LoadedModule("LocationModule"))
                    Me.SelectedNode = "View2"

                End If
                ' This request covers an already loaded module; after a fresh load request the
                ' completion handler navigates again to SelectedNode.
                regionManager.RequestNavigate(RegionNames.MainContentRegion, "View2")
            ElseIf Me.NavigationViewModel.CurrentSelectedItem.Name.ToString = "TreeView3" Then
                If Not ModuleAlreadyLoaded("EmployeeModule") Then
                    ' Only this branch shows the indicator at once; the LocationModule branch
                    ' relies on the download progress event.
                    Me.MainContentBusyIndicator.IsBusy = True
                    Me.ModuleManager.LoadModule("EmployeeModule")
                    Me.LoadedModuleList.Add(New LoadedModule("EmployeeModule"))
                    Me.SelectedNode = "View3"
                End If
                regionManager.RequestNavigate(RegionNames.MainContentRegion, "View3")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True when any entry in LoadedModuleList has the given name, meaning a load was
    ''' already requested.
    ''' </summary>
    Private Function ModuleAlreadyLoaded(ByVal ModuleName As String)
        Dim objLoadedModule As LoadedModule = Me.LoadedModuleList.Where(Function(x) x.ModuleName = ModuleName).FirstOrDefault()
        If Not IsNothing(objLoadedModule) Then
            Return True

        Else
            Return False
        End If
    End Function
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(propName As String)

        ' RaiseEvent does nothing when no handler is attached, so no null check is needed.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
End Class

''' <summary>
''' One entry of LoadedModuleList; entries are matched only by ModuleName.
''' </summary>
Public Class LoadedModule
    Public Property ModuleName As String
    Public Sub New(_ModuleName As String)
        Me.ModuleName = _ModuleName
    End Sub
End Class
