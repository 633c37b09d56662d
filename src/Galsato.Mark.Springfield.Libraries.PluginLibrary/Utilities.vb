''' <summary>
''' Small helpers shared by the library and the programs that use it.
''' </summary>
Public Class Utilities

    ''' <summary>
    ''' Replaces each character that a Windows file name cannot hold (\ / : * ? " &lt; &gt; | and
    ''' control characters) with "_". With IsPath True the "\" separators stay, so a folder path
    ''' such as "Rock\AC/DC" gives "Rock\AC_DC". The name is not shortened.
    ''' </summary>
    Public Shared Function MakeValidFileSystemName(ByVal Name As String, ByVal IsPath As Boolean) As String
        Dim sb As New System.Text.StringBuilder(Name)
        For i As Integer = 0 To sb.Length - 1
            Dim c As Char = sb(i)
            If Char.IsControl(c) OrElse "/:*?""<>|".IndexOf(c) > -1 OrElse (c = "\"c AndAlso Not IsPath) Then
                sb(i) = "_"c
            End If
        Next
        Return sb.ToString
    End Function

End Class
