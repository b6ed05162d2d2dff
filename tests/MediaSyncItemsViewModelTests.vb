Imports System.ComponentModel
Imports GaldeLio.MyriadSyncCore6
Imports GaldeLio.MyriadSyncCore6.Ui
Imports Xunit

Public Class MediaSyncItemsViewModelTests
    <Fact>
    Public Sub Descriptions_FollowTheModelsSyncItemType()
        Dim range As New MediaSyncGroupMediaRange With {.MediaStartID = 100, .MediaEndID = 200}
        Dim viewModel As New MediaSyncItemsViewModel With {.Model = range}
        Assert.Equal("Media Range", viewModel.TypeDescription)
        Assert.Equal("100 - 200", viewModel.ValueDescription)

        viewModel.Model = New MediaSyncGroupMediaType With {.MediaItemType = 7}
        Assert.Equal("Myriad Item Type", viewModel.TypeDescription)
        Assert.Equal("7", viewModel.ValueDescription)

        ' A SyncItemType outside the two enum values makes both descriptions read "Unknown type".
        viewModel.Model.SyncItemType = CType(5, SyncItemTypesEnum)
        Assert.Equal("Unknown type", viewModel.TypeDescription)
        Assert.Equal("Unknown type", viewModel.ValueDescription)

        ' A SyncItemType that disagrees with the subclass fails the cast.
        range.SyncItemType = SyncItemTypesEnum.MediaTypeMigrationItem
        viewModel.Model = range
        ' Setting Model did not throw, so the cast happens only when ValueDescription is read.
        Assert.Throws(Of InvalidCastException)(Function() viewModel.ValueDescription)
    End Sub

    <Fact>
    Public Sub PropertyChanged_FollowsOnlyTheCurrentModel()
        Dim oldModel As New MediaSyncGroupMediaRange
        Dim viewModel As New MediaSyncItemsViewModel With {.Model = oldModel}
        Dim raised As New List(Of String)
        ' The handler is attached after Model is set, so the first assignment is not recorded.
        AddHandler viewModel.PropertyChanged, Sub(sender As Object, e As PropertyChangedEventArgs) raised.Add(e.PropertyName)

        oldModel.MediaEndID = 200
        ' A change to any property of the current model is passed on as two notifications, one for
        ' each description, in this order.
        Assert.Equal({"TypeDescription", "ValueDescription"}, raised)

        raised.Clear()
        viewModel.Model = oldModel
        ' Assigning the model that is already set raises nothing.
        Assert.Empty(raised)

        Dim newModel As New MediaSyncGroupMediaType
        viewModel.Model = newModel
        ' A different model raises one notification with a Nothing property name, which WPF
        ' bindings treat as all properties having changed.
        Assert.Equal({CType(Nothing, String)}, raised)

        raised.Clear()
        oldModel.MediaStartID = 100
        ' The old model is no longer followed, so its changes are not passed on.
        Assert.Empty(raised)
        newModel.MediaItemType = 3
        Assert.Equal({"TypeDescription", "ValueDescription"}, raised)
    End Sub
End Class
