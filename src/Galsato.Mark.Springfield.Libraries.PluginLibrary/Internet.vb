Imports System.Net

''' <summary>
''' Downloads web documents for the dialogs while keeping their windows responsive.
''' </summary>
Public Class Internet

    ''' <summary>
    ''' Lets the default proxy log in with the user's own credentials.
    ''' </summary>
    Public Shared Sub SetupProxy()
        WebRequest.DefaultWebProxy.Credentials = CredentialCache.DefaultCredentials
    End Sub

    ''' <summary>
    ''' Returns the document's text once the download ends, pumping window messages meanwhile. A
    ''' failure returns "ERROR " and the error's message, e.g. "... (403) Forbidden."
    ''' </summary>
    Public Function WebDownloadToStringAsync(ByVal Url As String) As String
        Dim result As String = Nothing
        Using client As New WebClient
            client.Encoding = System.Text.Encoding.UTF8
            AddHandler client.DownloadStringCompleted,
                Sub(sender As Object, e As DownloadStringCompletedEventArgs)
                    If e.Error Is Nothing Then
                        result = e.Result
                    Else
                        result = "ERROR " & e.Error.Message
                    End If
                End Sub
            Try
                client.DownloadStringAsync(New Uri(Url))
            Catch ex As Exception
                Return "ERROR " & ex.Message
            End Try
            Do While result Is Nothing
                Application.DoEvents()
                System.Threading.Thread.Sleep(10)
            Loop
        End Using
        Return result
    End Function

End Class
