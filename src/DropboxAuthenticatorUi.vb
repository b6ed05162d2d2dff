Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Text
Imports System.Threading.Tasks
Imports GaldeLio.MyriadDatabaseCore6.UI

Public Class DropboxAuthenticatorUi

    Private _AccountId As String


    Dim _authTokenExpiryDateUtc As Date = Now.ToUniversalTime

    Public ReadOnly Property AccountId As String
        Get
            Return _AccountId
        End Get
    End Property


    Public ReadOnly Property AuthTokenExpiryDateUtc As Date
        Get
            Return _authTokenExpiryDateUtc
        End Get
    End Property

    ''' <summary>
    ''' Base64url without padding, as PKCE requires for the verifier and challenge. A 32-byte input
    ''' gives 44 Base64 characters ending in one "=", so the result is 43 characters.
    ''' </summary>
    Private Function Base64Encode(buf As Byte()) As String
        Return Convert.ToBase64String(buf).Replace("+", "-").Replace("/", "_").Replace("=", "")
    End Function

    Private Function CreateCodeVerifier() As String
        ' 32 random bytes encode to a 43-character verifier, the shortest length PKCE accepts.
        Dim buffer(31) As Byte
        Using rng As New RNGCryptoServiceProvider
            rng.GetBytes(buffer)
        End Using
        Return Base64Encode(buffer)
    End Function

    ''' <summary>
    ''' The challenge is SHA-256 of the verifier's text, so it must match code_challenge_method=S256
    ''' in the authorise URL.
    ''' </summary>
    Private Function CreateCodeChallenge(verifier As String) As String
        Using sha As New SHA256Managed
            Return Base64Encode(sha.ComputeHash(Encoding.UTF8.GetBytes(verifier)))
        End Using
    End Function

    ''' <summary>
    ''' Dropbox's authorise page for this app key and PKCE challenge.
    ''' </summary>
    Private Function GetAuthorizeUrl(appKey As String, codeChallenge As String) As String
        ' token_access_type=offline asks for a refresh token as well as the short-lived access
        ' token.
        Return String.Format("https://www.dropbox.com/oauth2/authorize?token_access_type=offline&client_id={0}&response_type=code&code_challenge={1}&code_challenge_method=S256", appKey, codeChallenge)
    End Function

    Public Function Authenticate(parent As Windows.Window, settings As DropboxBackupAppFileSystemSettings) As Boolean
        Dim success As Boolean
        ___BRDebug.EnterMethod2(DebugMode.Debug, "", "Authenticate", "D:\Developer\Repos\MyriadPlayout6\Tools\MyriadSyncCore6.Ui\Dropbox\DropboxAuthenticatorUi.vb", 54)
        ' Returns False and clears the stored credentials when the dialog is cancelled or anything
        ' inside throws.
        Try
            ' 1. Generate a random 32 byte string; this is our codeVerifier
            Dim codeVerifier As String = CreateCodeVerifier()
            ' 2. Hash the codeVerifier using SHA256, and Base64Url-encode it; this is our codeChallenge
            Dim codeChallenge As String = CreateCodeChallenge(codeVerifier)
            ' 3. Navigate to Dropbox website to acquire the authorisation code
            Const AppKey = "YOUR_DROPBOX_APP_KEY"
            Dim authorizeUrl = GetAuthorizeUrl(AppKey, codeChallenge)
            Dim wnd As New DropboxAuthWindow(AppKey)
            wnd.Owner = parent
            wnd.DropboxAuthUri = New Uri(authorizeUrl)
            ' This must be the verifier the challenge was made from, or the code exchange is
            ' rejected.
            wnd.CodeVerifier = codeVerifier
            success = wnd.ShowDialog.Value
            If success Then
                settings.RefreshToken = wnd.RefreshToken
                settings.AccessToken = wnd.AccessToken
                settings.IsAuthenticated = True
                ' TokenExpires is in seconds, so 14400 puts the expiry four hours after now.
                settings.AuthExpiryUtc = (Now.AddSeconds(wnd.TokenExpires)).ToUniversalTime
                settings.AccountId = wnd.AccountId
                _AccountId = settings.AccountId
                _authTokenExpiryDateUtc = settings.AuthExpiryUtc
            End If
        Finally
            ' 'On error' on exception - wish there was a more straight forward way
            If Not success Then
                ' Runs on failure and on exceptions, so a failed attempt never leaves old tokens
                ' marked as authenticated.
                settings.RefreshToken = Nothing
                settings.AccessToken = Nothing
                settings.IsAuthenticated = False
                settings.AuthExpiryUtc = Nothing ' Default value
                settings.AccountId = Nothing
            End If
            ___BRDebug.ExitMethod2(DebugMode.Debug, "", "Authenticate", "D:\Developer\Repos\MyriadPlayout6\Tools\MyriadSyncCore6.Ui\Dropbox\DropboxAuthenticatorUi.vb", 94)
        End Try
        Return success
    End Function

    ''' <summary>
    ''' On failure this returns False without clearing earlier settings.
    ''' </summary>
    Public Async Function AuthenticateWithDefaultBrowserAsync(parent As Windows.Window, settings As DropboxBackupAppFileSystemSettings) As Task(Of Boolean)
        Dim success As Boolean
        ' For some reason, unable to authenticate using this method
        ' 'nterop.Forms.DropboxRequestOAuth2Token Error: invalid_grant. OAuth 2.0 error response body: {"error": "invalid_grant", "error_description": "Code already used."}"

        ' Suggest a message to the user
        Windows.MessageBox.Show(String.Format(Localisation.My.Resources.InternetResources.BrowserOpenDropboxLoginProcessText, vbLf), GetApplicationTitle, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Information)
        ' 1. Generate a random 32 byte string; this is our codeVerifier
        ' 2. Hash the codeVerifier using SHA256, and Base64Url-encode it; this is our codeChallenge
        ' 3. Navigate to Dropbox website to acquire the authorisation code

        Dim codeVerifier As String = CreateCodeVerifier()
        Dim codeChallenge = CreateCodeChallenge(codeVerifier)
        Const AppKey = "YOUR_DROPBOX_APP_KEY"
        Try
            ' A failure to open the browser ends the attempt before the user is asked for a code.
            Process.Start(GetAuthorizeUrl(AppKey, codeChallenge))
        Catch ex As Exception
            ___BRDebug.ReportError(Localisation.My.Resources.InternetResources.NavigatingToTheDropboxWebsiteErrorText, ex, False)
            Return False
        End Try

        Dim code As String = ""
        ' A cancelled prompt or a blank code returns False without calling Dropbox.
        If GoodInputbox.Show(parent, Localisation.My.Resources.InternetResources.CodeFromDropboxWebsitePromptText, code, Nothing, Localisation.My.Resources.GeneralResources.AuthorisationCodeText, Nothing) AndAlso Not String.IsNullOrWhiteSpace(code) Then
            Try
                ' Only a completed exchange counts as success. Any HTTP or parsing error is
                ' reported here instead.
                Await GetDropboxTokenFromCodeAsync(code, codeVerifier, settings)
                settings.IsAuthenticated = True
                _AccountId = settings.AccountId
                _authTokenExpiryDateUtc = settings.AuthExpiryUtc
                success = True
            Catch ex As Exception
                ___BRDebug.ReportError(Localisation.My.Resources.InternetResources.AcquiringDropboxAuthorisationErrorText, ex, False)
            End Try
        End If
        Return success
    End Function


    ''' <summary>
    ''' Call Dropbox to get a refresh and access token
    ''' </summary>
    ''' <param name="code"></param>
    ''' <param name="codeVerifier"></param>
    ''' <param name="settings"></param>
    ''' <remarks></remarks>
    Private Async Function GetDropboxTokenFromCodeAsync(code As String, codeVerifier As String, settings As DropboxBackupAppFileSystemSettings) As Task
        Const AppKey = "YOUR_DROPBOX_APP_KEY"
        Dim tokenProperties = (Await RequestDropboxTokenAsync(code, codeVerifier, AppKey)).Children
        ' Unknown fields are ignored, and any field missing from the response
        ' keeps its earlier value.
        For Each jp As JProperty In tokenProperties
            Select Case jp.Name
                Case "access_token"
                    settings.AccessToken = jp.Value
                Case "expires_in"
                    ' expires_in is in seconds. For example, 14400 gives
                    ' UtcNow plus four hours.
                    settings.AuthExpiryUtc = Date.UtcNow + TimeSpan.FromSeconds(jp.Value.Value(Of Integer)())
                Case "refresh_token"
                    settings.RefreshToken = jp.Value
                Case "account_id"
                    settings.AccountId = jp.Value
            End Select
        Next
    End Function

    ''' <summary>
    ''' Posts the code to Dropbox's token endpoint and returns the parsed response. Shared with
    ''' DropboxAuthWindow, which makes the same exchange.
    ''' </summary>
    Friend Shared Async Function RequestDropboxTokenAsync(code As String, codeVerifier As String, appKey As String) As Task(Of JObject)
        ' https://www.dropbox.com/developers/documentation/http/documentation#oauth2-token
        Using httpClient As New HttpClient

            With httpClient
                Using req As New HttpRequestMessage(HttpMethod.Post, "https://api.dropboxapi.com/oauth2/token")
                    Using content As New MultipartFormDataContent
                        content.Add(New StringContent(code), "code")
                        content.Add(New StringContent("authorization_code"), "grant_type")
                        content.Add(New StringContent(codeVerifier), "code_verifier")
                        content.Add(New StringContent(appKey), "client_id")
                        req.Content = content

                        Using resp = Await .SendAsync(req)
                            ' Throws on any non-success status before settings are touched.
                            resp.EnsureSuccessStatusCode()
                            Return JObject.Parse(Await resp.Content.ReadAsStringAsync)
                        End Using
                    End Using
                End Using
            End With
        End Using
    End Function

End Class
