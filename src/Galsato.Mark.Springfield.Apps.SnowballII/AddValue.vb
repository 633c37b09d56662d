''' <summary>
''' A list item that shows one text and carries one value, for lists bound with
''' DisplayMember "Display" and ValueMember "Value".
''' </summary>
Public Class AddValue

    Public Sub New(ByVal Display As String, ByVal Value As Object)
        Me.Display = Display
        Me.Value = Value
    End Sub

    Public ReadOnly Property Display As String
    Public ReadOnly Property Value As Object

    Public Overrides Function ToString() As String
        Return Display
    End Function

End Class
