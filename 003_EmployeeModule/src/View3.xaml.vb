Imports System.ComponentModel.Composition
Imports System.Windows.Controls

<Export(GetType(View3))>
Partial Public Class View3
    Inherits UserControl

    ''' <summary>
    ''' InitializeComponent builds the content of View3.xaml onto this control.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
