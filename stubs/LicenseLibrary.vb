' Stand-in for the vendor's licence library (Galsato.Mark.Springfield.Libraries.LicenseLibrary),
' which is not available here. It refuses every key: no key exists that passes it, so the
' program's licence check stays in force.
Namespace Galsato.Mark.Springfield.Libraries.LicenseLibrary

    Public Class SerialNumber

        Public Shared Function isValidLicenseKey(ByVal ProductId As String, ByVal Key As String) As Boolean
            Return False
        End Function

        Public Shared Function ValidateInfraultionKey(ByVal Parameters As String, ByVal Key As String) As Boolean
            Return False
        End Function

    End Class

End Namespace
