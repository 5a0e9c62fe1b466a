' Stand-ins for the Telerik RadControls for Silverlight that the shell uses: the tree menu, the busy
' indicator and the docking containers, with no layout or rendering.
Imports System.Windows
Imports System.Windows.Controls

Namespace Telerik.Windows

    Public Class RadRoutedEventArgs
        Inherits RoutedEventArgs
    End Class

End Namespace

Namespace Telerik.Windows.Controls

    Public Class RadTreeView
        Inherits ItemsControl
        Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register("SelectedItem", GetType(Object), GetType(RadTreeView), Nothing)
        Public Event ItemClick As EventHandler(Of RadRoutedEventArgs)

        Public Property SelectedItem As Object
            Get
                Return GetValue(SelectedItemProperty)
            End Get
            Set(value As Object)
                SetValue(SelectedItemProperty, value)
            End Set
        End Property

        ''' <summary>A click selects the item, then raises ItemClick.</summary>
        Friend Sub OnItemClick(item As RadTreeViewItem)
            SelectedItem = item
            RaiseEvent ItemClick(item, New RadRoutedEventArgs())
        End Sub
    End Class

    Public Class RadTreeViewItem
        Inherits ItemsControl
        Public Property Header As Object

        Protected Overrides Sub OnClick()
            ' A click reaches OnItemClick only from a direct child of the tree: for a nested item
            ' the cast to RadTreeView throws, whereas the real control handles clicks at any
            ' depth.
            CType(Parent, RadTreeView).OnItemClick(Me)
        End Sub

        Public Overrides Function ToString() As String
            Return MyBase.ToString() & " """ & Header & """"
        End Function
    End Class

    Public Class RadBusyIndicator
        Inherits ContentControl
        Public Property IsBusy As Boolean

        Public Overrides Function ToString() As String
            Return MyBase.ToString() & If(IsBusy, " busy", " not busy")
        End Function
    End Class

    Public Class RadSplitContainer
        Inherits ItemsControl
    End Class

    Public Class RadPaneGroup
        Inherits ItemsControl
    End Class

    Public Class RadPane
        Inherits ContentControl
        Public Property Header As Object

        Public Overrides Function ToString() As String
            Return MyBase.ToString() & " """ & Header & """"
        End Function
    End Class

End Namespace
