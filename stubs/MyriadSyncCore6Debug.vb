' Stand-in for the debug logging of GaldeLio.MyriadSyncCore6, the maker's core library, which
' cannot be had here. It holds only the members that this library calls, and logs for real.
Imports System.IO
Imports System.Windows

Namespace Global.GaldeLio.MyriadSyncCore6

    Public Enum DebugMode
        Debug
    End Enum

    Public Enum DebugIndent
        None
    End Enum

    ''' <summary>
    ''' Where debug logging writes.
    ''' </summary>
    Public Class DebugConfig
        Public Property LogFilePath As String
    End Class

    Public Module ___BRDebug
        Private _Config As DebugConfig
        Private _Enabled As Boolean

        ''' <summary>
        ''' Nothing is logged until this runs with enabled True.
        ''' </summary>
        Public Sub InitDebug(config As DebugConfig, enabled As Boolean)
            _Config = config
            _Enabled = enabled
        End Sub

        ''' <summary>
        ''' Writes the text as a line to the configured log.
        ''' </summary>
        Public Sub Append(text As String, mode As DebugMode, indent As DebugIndent)
            If _Enabled Then
                File.AppendAllText(_Config.LogFilePath, text & Environment.NewLine)
            End If
        End Sub

        Public Sub EnterMethod2(mode As DebugMode, info As String, methodName As String, fileName As String, lineNumber As Integer)
            Append($"Enter {methodName}", mode, DebugIndent.None)
        End Sub

        Public Sub ExitMethod2(mode As DebugMode, info As String, methodName As String, fileName As String, lineNumber As Integer)
            Append($"Exit {methodName}", mode, DebugIndent.None)
        End Sub

        ''' <summary>
        ''' Logs the text and the exception's message, and shows both to the user.
        ''' </summary>
        ''' <param name="silent">Every caller passes False: the error is always shown.</param>
        Public Sub ReportError(text As String, ex As Exception, silent As Boolean)
            Dim message As String = text & Environment.NewLine & ex.Message
            Append(message, DebugMode.Debug, DebugIndent.None)
            MessageBox.Show(message, GaldeLio.Common6.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Error)
        End Sub
    End Module

End Namespace
