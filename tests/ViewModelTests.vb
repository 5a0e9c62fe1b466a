Imports Xunit

Public Class ViewModelTests
    Private Const Required = "Name is required"

    ''' <summary>
    ''' A minimal subclass that calls the protected AddError and RemoveError from a property setter.
    ''' </summary>
    Private Class PersonViewModel
        Inherits TelerikDocing.ViewModelBaseCPMMS
        Private _name As String

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
                ' A null or empty value adds the message; any other value removes the same
                ' message, even when it was never added.
                If String.IsNullOrEmpty(value) Then AddError("Name", Required) Else RemoveError("Name", Required)
                OnPropertyChanged("Name")
            End Set
        End Property
    End Class

    <Fact>
    Public Sub ErrorsAreKeptPerPropertyAndAnnounced()
        Dim model As New PersonViewModel()
        Dim errorsChanged As New List(Of String), propertiesChanged As New List(Of String)
        AddHandler model.ErrorsChanged, Sub(sender, e) errorsChanged.Add(e.PropertyName)
        AddHandler model.PropertyChanged, Sub(sender, e) propertiesChanged.Add(e.PropertyName)

        model.Name = ""
        Assert.True(model.HasErrors)
        Assert.Equal({Required}, model.GetErrors("Name").Cast(Of String)())
        model.Name = "Ann"

        Assert.False(model.HasErrors)
        Assert.Empty(model.GetErrors("Name"))
        ' Each of the two assignments raises ErrorsChanged once: the first adds the error and the
        ' second removes it.
        Assert.Equal({"Name", "Name"}, errorsChanged)
        Assert.Equal({"Name", "Name"}, propertiesChanged)
        Assert.False(model.IsDesignTime)
    End Sub

    <Fact>
    Public Sub AValidFirstValueOrAnAskedPropertyHoldsNoError()
        Dim model As New PersonViewModel()

        model.Name = "Ann"
        ' Asking for the errors of a property that has none must not create an error for it, so
        ' HasErrors stays false.
        model.GetErrors("Age")

        Assert.False(model.HasErrors)
    End Sub

    <Fact>
    Public Sub RelayCommandRunsItsActionAndFollowsIsEnabled()
        Dim runs = 0, changes = 0
        Dim command As New TelerikDocing.RelayCommand(Sub() runs += 1)
        AddHandler command.CanExecuteChanged, Sub(sender, e) changes += 1

        ' A new command starts disabled, so CanExecute is false until IsEnabled is set.
        Assert.False(command.CanExecute(Nothing))
        command.IsEnabled = True
        ' Setting IsEnabled to True a second time raises no new CanExecuteChanged, which is why
        ' the count stays at 1.
        command.IsEnabled = True
        command.Execute(Nothing)

        Assert.True(command.CanExecute(Nothing))
        Assert.Equal(1, changes)
        Assert.Equal(1, runs)
    End Sub
End Class
