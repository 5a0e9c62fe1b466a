' MEF-exported view placed in MainContentRegion; MEF sets its event aggregator field after the
' constructor loads the XAML.
Imports System.ComponentModel.Composition
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports Microsoft.Practices.Prism.Events

<Export(GetType(View2))> _
Partial Public Class View2
    Inherits UserControl

    <Import()>
    Public eventAggregator As IEventAggregator

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
