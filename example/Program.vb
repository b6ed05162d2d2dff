Imports System.IO
Imports GaldeLio.MyriadSyncCore6
Imports GaldeLio.MyriadSyncCore6.Ui

Module Program
    Sub Main()
        Dim logPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "example.log")
        ' Passing a config with this path turns on the library's debug log; the tests show that
        ' one initialisation line is written to the file at once.
        SyncCoreUiShared.SetDebugMode(New DebugConfig With {.LogFilePath = logPath})

        Dim viewModel As New MediaSyncItemsViewModel
        ' The descriptions follow the model's SyncItemType, so this prints "Media Range: 100 -
        ' 200".
        viewModel.Model = New MediaSyncGroupMediaRange With {.MediaStartID = 100, .MediaEndID = 200}
        Console.WriteLine($"{viewModel.TypeDescription}: {viewModel.ValueDescription}")
        ' Assigning a new model changes both descriptions, so this prints "Myriad Item Type: 3".
        viewModel.Model = New MediaSyncGroupMediaType With {.MediaItemType = 3}
        Console.WriteLine($"{viewModel.TypeDescription}: {viewModel.ValueDescription}")
        Console.WriteLine($"Debug log: {logPath}")
    End Sub
End Module
