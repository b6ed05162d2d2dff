' Starts debug tracing for the sync UI from a supplied configuration, then logs that it started.
Imports GaldeLio.MyriadSyncCore6

Public Class SyncCoreUiShared
    Public Shared Sub SetDebugMode(config As DebugConfig)
        ' A null configuration leaves debugging untouched and logs nothing.
        If config IsNot Nothing Then
            ___BRDebug.InitDebug(config, True)
            Append("Myriad Sync Core UI Debug Initialised",
                   DebugMode.Debug, DebugIndent.None)
        End If
    End Sub
End Class
