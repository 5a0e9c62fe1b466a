' Abstract view-model base adding property change notification and a design-time flag to
' ViewModelValidation's per-property error tracking, so derived view models raise both kinds of
' events.
Imports System.ComponentModel

Public MustInherit Class ViewModelBaseCPMMS
    Inherits ViewModelValidation
    Implements INotifyPropertyChanged


    'IsDesignTimeProperty
    Public ReadOnly Property IsDesignTime() As Boolean
        Get
            ' True while running inside a visual designer, letting view models skip runtime-only
            ' work.
            Return DesignerProperties.IsInDesignTool
        End Get

    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(propName As String)

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
End Class
