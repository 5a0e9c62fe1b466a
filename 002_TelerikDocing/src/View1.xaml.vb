' MEF-exported view for the main content region; MEF fills its event aggregator after
' construction.
Imports System.ComponentModel.Composition
Imports System.Windows.Controls
Imports Microsoft.Practices.Prism.Events
<Export(GetType(View1))>
Public Partial Class View1
    Inherits UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    <Import()>
    Public eventAggregator As IEventAggregator

End Class
