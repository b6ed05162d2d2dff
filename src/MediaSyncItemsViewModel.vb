Imports System.ComponentModel

''' <summary>
''' View model which represents a Media Key, which may or may not be composed of a Media Item.
''' </summary>
''' <remarks></remarks>
Public Class MediaSyncItemsViewModel
    Implements INotifyPropertyChanged

    ' Reimplement INotifyPropertyChanged, to allow the other array elements changed event to pass through.
    ' This requires that NotifyPropertyChanged is Protected Internal, so that the event can be raised
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Access to the parent model, which associates the items with a particular table in the database.
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents _Model As MediaSyncGroupBase

    Public Property Model As MediaSyncGroupBase
        Get
            Return _Model
        End Get
        Set(value As MediaSyncGroupBase)
            ' Raises only on a real change. A Nothing property name tells bindings that every
            ' property may have changed.
            If _Model Is Nothing OrElse Not _Model.Equals(value) Then
                _Model = value
                NotifyPropertyChanged(Nothing)
            End If
        End Set
    End Property

    Public ReadOnly Property TypeDescription As String
        Get
            Dim description As String
            ' Needs Model to be set first, otherwise this throws.
            Select Case _Model.SyncItemType
                Case SyncItemTypesEnum.MediaRangeMigrationItem ' MediaRange = 0
                    description = "Media Range"
                Case SyncItemTypesEnum.MediaTypeMigrationItem ' MediaType = 1
                    description = "Myriad Item Type"
                Case Else
                    description = Localisation.My.Resources.GeneralResources.UnknownTypeText
            End Select
            Return description
        End Get

    End Property

    Public ReadOnly Property ValueDescription As String
        Get
            Dim description As String
            Select Case _Model.SyncItemType
                Case SyncItemTypesEnum.MediaRangeMigrationItem ' MediaRange = 0
                    ' The cast relies on SyncItemType matching the concrete subclass. A mismatch
                    ' throws InvalidCastException.
                    Dim myModel As MediaSyncGroupMediaRange = DirectCast(Model, MediaSyncGroupMediaRange)
                    ' For example, a range of 100 to 200 shows as "100 - 200".
                    description = $"{myModel.MediaStartID} - {myModel.MediaEndID}"
                Case SyncItemTypesEnum.MediaTypeMigrationItem ' MediaType = 1
                    Dim myModel As MediaSyncGroupMediaType = DirectCast(Model, MediaSyncGroupMediaType)
                    description = myModel.MediaItemType.ToString
                Case Else
                    description = Localisation.My.Resources.GeneralResources.UnknownTypeText
            End Select
            Return description
        End Get
    End Property

    ''' <summary>
    ''' Both descriptions are computed from the model, so any model change re-raises both.
    ''' WithEvents moves this handler to each newly assigned model.
    ''' </summary>
    Private Sub _Model_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Model.PropertyChanged
        NotifyPropertyChanged(NameOf(TypeDescription))
        NotifyPropertyChanged(NameOf(ValueDescription))
    End Sub
End Class
