Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Shows Dropbox's authorise page, takes the code that the page shows, and exchanges it for tokens.
''' </summary>
Public Class DropboxAuthWindow
    Inherits Window

    Private ReadOnly _AppKey As String
    Private ReadOnly _Browser As New WebBrowser
    Private ReadOnly _CodeTextBox As New TextBox With {.MinWidth = 300}

    Public Property DropboxAuthUri As Uri
    Public Property CodeVerifier As String
    Public Property AccessToken As String
    Public Property RefreshToken As String
    Public Property AccountId As String
    ''' <summary>
    ''' Seconds until the access token expires.
    ''' </summary>
    Public Property TokenExpires As Integer

    Public Sub New(appKey As String)
        _AppKey = appKey
        Width = 800
        Height = 700
        WindowStartupLocation = WindowStartupLocation.CenterOwner
        Dim okButton As New Button With {.Content = "OK", .IsDefault = True, .MinWidth = 75}
        AddHandler okButton.Click, AddressOf OkButton_Click
        ' The authorise URL has no redirect URI, so the page shows the user a code to enter here.
        Dim codePanel As New StackPanel With {.Orientation = Orientation.Horizontal, .Margin = New Thickness(10)}
        codePanel.Children.Add(New Label With {.Content = Localisation.My.Resources.GeneralResources.AuthorisationCodeText})
        codePanel.Children.Add(_CodeTextBox)
        codePanel.Children.Add(okButton)
        DockPanel.SetDock(codePanel, Dock.Bottom)
        Dim panel As New DockPanel
        panel.Children.Add(codePanel)
        panel.Children.Add(_Browser)
        Content = panel
        AddHandler Loaded, Sub() _Browser.Navigate(DropboxAuthUri)
    End Sub

    ''' <summary>
    ''' Exchanges the code for tokens and closes with True; a failure is reported and the window stays open.
    ''' </summary>
    Private Async Sub OkButton_Click(sender As Object, e As RoutedEventArgs)
        If String.IsNullOrWhiteSpace(_CodeTextBox.Text) Then Return
        Try
            Dim token = Await DropboxAuthenticatorUi.RequestDropboxTokenAsync(_CodeTextBox.Text, CodeVerifier, _AppKey)
            AccessToken = token.Value(Of String)("access_token")
            RefreshToken = token.Value(Of String)("refresh_token")
            AccountId = token.Value(Of String)("account_id")
            TokenExpires = token.Value(Of Integer)("expires_in")
            DialogResult = True
        Catch ex As Exception
            ___BRDebug.ReportError(Localisation.My.Resources.InternetResources.AcquiringDropboxAuthorisationErrorText, ex, False)
        End Try
    End Sub
End Class
