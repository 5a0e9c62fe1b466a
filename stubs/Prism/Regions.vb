' Stand-in for Prism 4's regions: a content control named by RegionManager.RegionName becomes a region
' once a region manager is set on it or an ancestor; views registered with a region are created
' through MEF and added once; the active view is the content control's content.
Imports System.ComponentModel.Composition.Hosting
Imports System.Windows
Imports System.Windows.Controls

Namespace Microsoft.Practices.Prism.Regions

    Public Interface IRegionManager
        ReadOnly Property Regions As RegionCollection
        Function RegisterViewWithRegion(regionName As String, viewType As Type) As IRegionManager
        Sub RequestNavigate(regionName As String, source As String)
    End Interface

    Public Class RegionManager
        Implements IRegionManager
        Public Shared ReadOnly RegionNameProperty As DependencyProperty = DependencyProperty.RegisterAttached("RegionName", GetType(String), GetType(RegionManager), New PropertyMetadata(AddressOf UpdateRegions))
        Public Shared ReadOnly RegionManagerProperty As DependencyProperty = DependencyProperty.RegisterAttached("RegionManager", GetType(IRegionManager), GetType(RegionManager), New PropertyMetadata(AddressOf UpdateRegions))
        ''' <summary>Controls named as regions that no region manager has reached yet.</summary>
        Private Shared ReadOnly pending As New List(Of ContentControl)
        Private ReadOnly container As CompositionContainer
        Private ReadOnly registered As New HashSet(Of Tuple(Of String, Type))
        Public ReadOnly Property Regions As New RegionCollection Implements IRegionManager.Regions

        Public Sub New(container As CompositionContainer)
            Me.container = container
        End Sub

        Public Shared Sub SetRegionName(regionTarget As DependencyObject, regionName As String)
            regionTarget.SetValue(RegionNameProperty, regionName)
        End Sub

        Public Shared Sub SetRegionManager(target As DependencyObject, value As IRegionManager)
            target.SetValue(RegionManagerProperty, value)
        End Sub

        Private Shared Sub UpdateRegions(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            If d.GetValue(RegionNameProperty) IsNot Nothing AndAlso Not pending.Contains(d) Then pending.Add(d)
            For Each target In pending.ToList()
                Dim element As FrameworkElement = target
                Do While element IsNot Nothing AndAlso element.GetValue(RegionManagerProperty) Is Nothing
                    element = TryCast(element.Parent, FrameworkElement)
                Loop
                If element IsNot Nothing Then
                    pending.Remove(target)
                    CType(element.GetValue(RegionManagerProperty), RegionManager).AddRegion(New Region(target.GetValue(RegionNameProperty), target))
                End If
            Next
        End Sub

        Private Sub AddRegion(region As Region)
            Regions(region.Name) = region
            For Each registration In registered.Where(Function(r) r.Item1 = region.Name)
                region.Add(CreateView(registration.Item2))
            Next
        End Sub

        Public Function RegisterViewWithRegion(regionName As String, viewType As Type) As IRegionManager Implements IRegionManager.RegisterViewWithRegion
            If registered.Add(Tuple.Create(regionName, viewType)) AndAlso Regions.ContainsKey(regionName) Then Regions(regionName).Add(CreateView(viewType))
            Return Me
        End Function

        ''' <summary>Activates the region's view whose type has the given name; changes nothing where there is none.</summary>
        Public Sub RequestNavigate(regionName As String, source As String) Implements IRegionManager.RequestNavigate
            ' Only activates a view already in the region, matched by type name; Prism's
            ' navigation also creates the view when none matches.
            If Regions.ContainsKey(regionName) Then Regions(regionName).Activate(source)
        End Sub

        Private Function CreateView(viewType As Type) As Object
            Return container.GetExports(viewType, Nothing, Nothing).First().Value
        End Function
    End Class

    Public Class RegionCollection
        Inherits Dictionary(Of String, Region)

        Public Function ContainsRegionWithName(regionName As String) As Boolean
            Return ContainsKey(regionName)
        End Function
    End Class

    Public Class Region
        Private ReadOnly target As ContentControl
        Private ReadOnly views As New List(Of Object)
        Public ReadOnly Property Name As String

        ''' <summary>
        ''' Only a ContentControl can be a region here; Prism's adapters also turn an ItemsControl
        ''' or a Selector into a region.
        ''' </summary>
        Public Sub New(name As String, target As ContentControl)
            Me.Name = name
            Me.target = target
        End Sub

        ''' <summary>The first view added becomes the active one.</summary>
        Public Sub Add(view As Object)
            views.Add(view)
            If views.Count = 1 Then target.Content = view
        End Sub

        Public Sub Activate(viewName As String)
            Dim view = views.FirstOrDefault(Function(v) v.GetType().Name = viewName)
            If view IsNot Nothing Then target.Content = view
        End Sub
    End Class

End Namespace
