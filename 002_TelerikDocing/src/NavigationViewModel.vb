' View model for a Telerik tree-view navigation area, created by MEF, which fills its public
' eventAggregator and regionManager fields from the container. It exposes the selected tree item
' as a bindable property and a click command.
Imports System.ComponentModel.Composition
Imports System.Windows
Imports Telerik.Windows.Controls
Imports System.Windows.Controls
Imports Microsoft.Practices.Prism.Regions
Imports Microsoft.Practices.Prism.Commands
Imports Microsoft.Practices.Prism.Events

<Export(GetType(NavigationViewModel))>
Public Class NavigationViewModel
    Inherits ViewModelBaseCPMMS

    <Import()>
    Public eventAggregator As IEventAggregator

    <Import()>
    Public regionManager As IRegionManager

#Region "Properties"

    Private _RadTreeViewItemClickCommand As RelayCommand
    Public Property RadTreeViewItemClickCommand() As RelayCommand
        Get
            Return _RadTreeViewItemClickCommand
        End Get
        Private Set(ByVal value As RelayCommand)
            _RadTreeViewItemClickCommand = value
        End Set
    End Property

    Private _CurrentSelectedItem As RadTreeViewItem
    Public Property CurrentSelectedItem As RadTreeViewItem
        Get
            Return _CurrentSelectedItem
        End Get
        Set(ByVal value As RadTreeViewItem)
            _CurrentSelectedItem = value
            ' The string must match the property name exactly for bound controls to pick up the
            ' new value.
            Me.OnPropertyChanged("CurrentSelectedItem")
        End Set
    End Property

#End Region

#Region "Constructors"

#End Region

#Region "Command Wire-up"

    Private Sub WireCommands()
    End Sub

#End Region

#Region "Event Subscriptions"

#End Region

    ''' <summary>
    ''' MEF calls this constructor first and sets the imported fields afterward, so eventAggregator
    ''' and regionManager are still Nothing while WireCommands runs.
    ''' </summary>
    <ImportingConstructor>
    Public Sub New()

        Me.WireCommands()


    End Sub

    Public Sub NavigateToSelectedItem()

    End Sub


End Class
