' Stand-in for the media sync groups of GaldeLio.MyriadSyncCore6, the maker's core library, which
' cannot be had here. It holds only the members that this library calls.
Imports System.ComponentModel

Namespace Global.GaldeLio.MyriadSyncCore6

    Public Enum SyncItemTypesEnum As Integer
        MediaRangeMigrationItem = 0
        MediaTypeMigrationItem = 1
    End Enum

    Public MustInherit Class MediaSyncGroupBase
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' Set by each subclass when it is created, but writable, so it can disagree with the subclass.
        ''' </summary>
        Public Property SyncItemType As SyncItemTypesEnum
    End Class

    Public Class MediaSyncGroupMediaRange
        Inherits MediaSyncGroupBase

        Private _MediaStartID As Integer
        Private _MediaEndID As Integer

        Public Sub New()
            SyncItemType = SyncItemTypesEnum.MediaRangeMigrationItem
        End Sub

        Public Property MediaStartID As Integer
            Get
                Return _MediaStartID
            End Get
            Set(value As Integer)
                _MediaStartID = value
                NotifyPropertyChanged(NameOf(MediaStartID))
            End Set
        End Property

        Public Property MediaEndID As Integer
            Get
                Return _MediaEndID
            End Get
            Set(value As Integer)
                _MediaEndID = value
                NotifyPropertyChanged(NameOf(MediaEndID))
            End Set
        End Property
    End Class

    Public Class MediaSyncGroupMediaType
        Inherits MediaSyncGroupBase

        Private _MediaItemType As Integer

        Public Sub New()
            SyncItemType = SyncItemTypesEnum.MediaTypeMigrationItem
        End Sub

        ''' <summary>
        ''' The item type's number.
        ''' </summary>
        Public Property MediaItemType As Integer
            Get
                Return _MediaItemType
            End Get
            Set(value As Integer)
                _MediaItemType = value
                NotifyPropertyChanged(NameOf(MediaItemType))
            End Set
        End Property
    End Class

End Namespace
