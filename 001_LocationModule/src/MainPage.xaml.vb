' Root control set as RootVisual at startup; its constructor only loads the XAML layout.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports Microsoft.Practices.Prism.Regions
Imports System.ComponentModel.Composition
Imports Microsoft.Practices.Prism.Events

Public Partial Class MainPage
    Inherits UserControl

    Public Sub New()
        InitializeComponent()

    End Sub

End Class
