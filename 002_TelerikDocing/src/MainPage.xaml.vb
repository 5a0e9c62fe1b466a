' Code-behind for a user control whose constructor only loads its XAML.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Effects

Partial Public Class MainPage
    Inherits UserControl

    Public Sub New()
        InitializeComponent()

    End Sub

    
End Class
