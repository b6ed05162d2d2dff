' Stand-in for the Dropbox settings of GaldeLio.MyriadDatabaseCore6.UI, the maker's database
' library, which cannot be had here. Plain properties, only those that this library sets.
Namespace Global.GaldeLio.MyriadDatabaseCore6.UI

    Public Class DropboxBackupAppFileSystemSettings
        Public Property RefreshToken As String
        Public Property AccessToken As String
        Public Property AccountId As String
        Public Property IsAuthenticated As Boolean
        Public Property AuthExpiryUtc As Date
    End Class

End Namespace
