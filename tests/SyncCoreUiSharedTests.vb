Imports System.IO
Imports GaldeLio.MyriadSyncCore6
Imports GaldeLio.MyriadSyncCore6.Ui
Imports Xunit

Public Class SyncCoreUiSharedTests
    <Fact>
    Public Sub SetDebugMode_LogsToTheConfiguredFile_AndNothingWithoutAConfig()
        Dim logPath As String = Path.GetTempFileName()
        Try
            SyncCoreUiShared.SetDebugMode(New DebugConfig With {.LogFilePath = logPath})
            ' The file holds exactly the initialisation line, so enabling the log writes it
            ' straight away.
            Assert.Equal({"Myriad Sync Core UI Debug Initialised"}, File.ReadAllLines(logPath))

            SyncCoreUiShared.SetDebugMode(Nothing)
            ' Passing Nothing adds nothing to the log.
            Assert.Equal(1, File.ReadAllLines(logPath).Length)
        Finally
            ' The temporary file is deleted in Finally, so it is removed even when an assertion
            ' fails.
            File.Delete(logPath)
        End Try
    End Sub
End Class
