Imports System.ComponentModel

''' <summary>
''' Keeps error messages per property name and raises ErrorsChanged so bound controls refresh.
''' </summary>
Public Class ViewModelValidation
    Implements INotifyDataErrorInfo

    'Holds a collection of validation error messages for each property
    Protected ErrorList As New Dictionary(Of String, List(Of String))

    ' INotifyDataErrorInfo events 
    Public Event ErrorsChanged As EventHandler(Of DataErrorsChangedEventArgs) Implements System.ComponentModel.INotifyDataErrorInfo.ErrorsChanged

#Region "INotifyDataErrorInfo - Functions"
    ''' <summary>
    ''' A property with no entry gets an empty list first, so the result is never Nothing.
    ''' </summary>
    Public Function GetErrors(ByVal propertyName As String) As IEnumerable Implements System.ComponentModel.INotifyDataErrorInfo.GetErrors
        CheckErrorCollectionForProperty(propertyName)
        Return ErrorList(propertyName)
    End Function

    Public ReadOnly Property HasErrors As Boolean Implements System.ComponentModel.INotifyDataErrorInfo.HasErrors
        Get
            Return ErrorList.Values.Any(Function(errors) errors.Count > 0)
        End Get
    End Property

    ' General function used to ensure that a collection instance is set for CurrentError()
    Public Sub CheckErrorCollectionForProperty(ByVal propertyName As String)
        ' A Nothing property name makes the dictionary throw ArgumentNullException.
        If Not ErrorList.ContainsKey(propertyName) Then
            ErrorList(propertyName) = New List(Of String)
        End If
    End Sub
#End Region

#Region "Add/Remove Error Helper functions"
    ' Helper method to put a new validation error in the CurentErrors collection and raise the ErrorsChanged
    ' event for the specified property
    Protected Sub AddError(ByVal propertyName As String, ByVal strError As String)
        ' The same message can be added twice. The list keeps both, and every call raises
        ' ErrorsChanged.
        CheckErrorCollectionForProperty(propertyName)
        ErrorList(propertyName).Add(strError)
        RaiseErrorsChanged(propertyName)
    End Sub

    ' Helper method for removing an error from the CurrentErrors collection and raising the 
    ' ErrorsChanged event for the specified property
    Protected Sub RemoveError(ByVal propertyName As String, ByVal strError As String)
        ' Remove drops only the first match, so a message added twice needs two calls.
        CheckErrorCollectionForProperty(propertyName)
        If ErrorList(propertyName).Contains(strError) Then
            ErrorList(propertyName).Remove(strError)
            RaiseErrorsChanged(propertyName)
        End If

    End Sub
    Protected Sub RaiseErrorsChanged(ByVal propertyName As String)
        RaiseEvent ErrorsChanged(Me, New DataErrorsChangedEventArgs(propertyName))
    End Sub

#End Region

End Class
