' Stand-ins for Silverlight's element and control classes: what the parts' XAML and code use, with no
' layout or rendering. ToString gives the line that the stand-in runtime shows for an element.
Imports System.Windows.Markup

Namespace System.Windows

    Public Class UIElement
        Inherits DependencyObject

        ''' <summary>A click routed here by the stand-in runtime.</summary>
        Protected Friend Overridable Sub OnClick()
        End Sub
    End Class

    Public Class FrameworkElement
        Inherits UIElement
        Friend ReadOnly NameScope As New Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing here sets it when Content, Child or Children changes, unlike Silverlight, where
        ''' adding an element to one of them gives it a Parent.
        ''' </summary>
        Friend ParentObject As DependencyObject
        Private _dataContext As Object

        Public Property Name As String
        Public Property Style As Style
        Public ReadOnly Property Resources As New ResourceDictionary
        ''' <summary>
        ''' Never raised: only this class could raise it and it has no RaiseEvent, unlike
        ''' Silverlight, which raises Loaded once the element is in the live tree.
        ''' </summary>
        Public Event Loaded(sender As Object, e As RoutedEventArgs)

        Public ReadOnly Property Parent As DependencyObject
            Get
                Return ParentObject
            End Get
        End Property

        ''' <summary>Inherited from the parent unless set here.</summary>
        Public Property DataContext As Object
            Get
                Return If(_dataContext, TryCast(Parent, FrameworkElement)?.DataContext)
            End Get
            Set(value As Object)
                _dataContext = value
            End Set
        End Property

        Public Function FindName(name As String) As Object
            Dim found As Object = Nothing
            NameScope.TryGetValue(name, found)
            Return found
        End Function

        Public Overrides Function ToString() As String
            Return Me.GetType().Name & If(String.IsNullOrEmpty(Name), "", " " & Name)
        End Function
    End Class

    Public Class RoutedEventArgs
        Inherits EventArgs
    End Class

    Public Class ResourceDictionary
        Inherits Dictionary(Of Object, Object)
    End Class

    <ContentProperty("Setters")>
    Public Class Style
        Public ReadOnly Property Setters As New List(Of Setter)
    End Class

    Public Class Setter
    End Class

End Namespace

Namespace System.Windows.Controls

    <ContentProperty("Content")>
    Public Class ContentControl
        Inherits FrameworkElement
        Public Property Content As Object

        Public Overrides Function ToString() As String
            Return MyBase.ToString() & If(TypeOf Content Is String AndAlso Content <> "", " """ & Content & """", "")
        End Function
    End Class

    Public Class UserControl
        Inherits ContentControl
    End Class

    <ContentProperty("Items")>
    Public Class ItemsControl
        Inherits FrameworkElement
        Public ReadOnly Property Items As New List(Of Object)
    End Class

    <ContentProperty("Children")>
    Public Class Panel
        Inherits FrameworkElement
        Public ReadOnly Property Children As New List(Of UIElement)
    End Class

    Public Class Grid
        Inherits Panel
    End Class

    Public Class StackPanel
        Inherits Panel
    End Class

    <ContentProperty("Child")>
    Public Class Border
        Inherits FrameworkElement
        Public Property Child As UIElement
    End Class

    <ContentProperty("Text")>
    Public Class TextBlock
        Inherits FrameworkElement
        Public Property Text As String

        Public Overrides Function ToString() As String
            Return MyBase.ToString() & " """ & Text & """"
        End Function
    End Class

End Namespace

Namespace System.Windows.Markup

    ''' <summary>Names the property that an element's child elements and inner text go to.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class ContentPropertyAttribute
        Inherits Attribute
        Public ReadOnly Property Name As String

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

End Namespace
