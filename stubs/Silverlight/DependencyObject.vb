' Stand-in for Silverlight's dependency properties: values kept per object, a change callback, and
' the target side of a two-way binding, which hands a new value to the DataContext.
Namespace System.Windows

    Public Class DependencyObject
        Private ReadOnly values As New Dictionary(Of DependencyProperty, Object)
        ''' <summary>Binding paths by target property name, set by the XAML loader.</summary>
        Friend ReadOnly Bindings As New Dictionary(Of String, String)

        Public Function GetValue(dp As DependencyProperty) As Object
            Dim value As Object = Nothing
            ' An unset property gives Nothing; Silverlight gives the metadata's default value.
            values.TryGetValue(dp, value)
            Return value
        End Function

        Public Sub SetValue(dp As DependencyProperty, value As Object)
            values(dp) = value
            Dim path As String = Nothing
            Dim source = TryCast(Me, FrameworkElement)?.DataContext
            If source IsNot Nothing AndAlso Bindings.TryGetValue(dp.Name, path) Then CallByName(source, path, CallType.Set, value)
            ' The callback runs on every SetValue, even with an unchanged value, and gets no old
            ' or new value, unlike Silverlight.
            If dp.Metadata IsNot Nothing Then dp.Metadata.Callback(Me, New DependencyPropertyChangedEventArgs())
        End Sub
    End Class

    Public Class DependencyProperty
        Friend ReadOnly Name As String
        Friend ReadOnly Metadata As PropertyMetadata

        Private Sub New(name As String, metadata As PropertyMetadata)
            Me.Name = name
            Me.Metadata = metadata
        End Sub

        Public Shared Function Register(name As String, propertyType As Type, ownerType As Type, typeMetadata As PropertyMetadata) As DependencyProperty
            Return New DependencyProperty(name, typeMetadata)
        End Function

        Public Shared Function RegisterAttached(name As String, propertyType As Type, ownerType As Type, defaultMetadata As PropertyMetadata) As DependencyProperty
            Return New DependencyProperty(name, defaultMetadata)
        End Function
    End Class

    Public Class PropertyMetadata
        Friend ReadOnly Callback As PropertyChangedCallback

        Public Sub New(propertyChangedCallback As PropertyChangedCallback)
            Callback = propertyChangedCallback
        End Sub
    End Class

    Public Delegate Sub PropertyChangedCallback(d As DependencyObject, e As DependencyPropertyChangedEventArgs)

    Public Class DependencyPropertyChangedEventArgs
    End Class

End Namespace
