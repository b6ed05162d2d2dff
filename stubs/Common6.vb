' Stand-in for GaldeLio.Common6, the maker's shared library, which cannot be had here. It holds
' only the members that this library calls: the application's title and a plain WPF input dialog.
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls

Namespace Global.GaldeLio.Common6

    Public Module ApplicationInfo
        ''' <summary>
        ''' The title of the running application's entry assembly.
        ''' </summary>
        Public Function GetApplicationTitle() As String
            Return New ApplicationServices.AssemblyInfo(Assembly.GetEntryAssembly).Title
        End Function
    End Module

End Namespace

Namespace Global.GaldeLio.Common6.UI

    ''' <summary>
    ''' A modal input dialog: the prompt, a text box holding the value, OK and Cancel.
    ''' </summary>
    Public Class GoodInputbox
        Inherits Window

        Private ReadOnly _ValueTextBox As New TextBox

        Private Sub New(owner As Window, prompt As String, value As String, title As String)
            Me.Owner = owner
            Me.Title = title
            SizeToContent = SizeToContent.WidthAndHeight
            WindowStartupLocation = WindowStartupLocation.CenterOwner
            _ValueTextBox.Text = value
            _ValueTextBox.MinWidth = 300
            Dim okButton As New Button With {.Content = "OK", .IsDefault = True, .MinWidth = 75}
            AddHandler okButton.Click, Sub() DialogResult = True
            Dim cancelButton As New Button With {.Content = "Cancel", .IsCancel = True, .MinWidth = 75}
            Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
            buttons.Children.Add(okButton)
            buttons.Children.Add(cancelButton)
            Dim panel As New StackPanel With {.Margin = New Thickness(10)}
            panel.Children.Add(New TextBlock With {.Text = prompt})
            panel.Children.Add(_ValueTextBox)
            panel.Children.Add(buttons)
            Content = panel
        End Sub

        ''' <summary>
        ''' Shows the dialog over owner. OK writes the text back into value and returns True;
        ''' Cancel or closing returns False and leaves value as it was.
        ''' </summary>
        ''' <param name="validation">Not used; the only caller passes Nothing.</param>
        ''' <param name="helpContext">Not used; the only caller passes Nothing.</param>
        Public Overloads Shared Function Show(owner As Window, prompt As String, ByRef value As String, validation As Object, title As String, helpContext As Object) As Boolean
            Dim dialog As New GoodInputbox(owner, prompt, value, title)
            If dialog.ShowDialog.GetValueOrDefault Then
                value = dialog._ValueTextBox.Text
                Return True
            End If
            Return False
        End Function
    End Class

End Namespace
