''' <summary>
''' Reads the host program's settings, kept by Visual Basic's SaveSetting under the program's
''' product name.
''' </summary>
Public Class SettingsDB

    Public Function GetSetting(ByVal Section As String, ByVal Key As String, ByVal [Default] As String) As String
        Return Interaction.GetSetting(Application.ProductName, Section, Key, [Default])
    End Function

End Class
