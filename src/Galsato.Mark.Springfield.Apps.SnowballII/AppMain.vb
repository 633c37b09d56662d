' Starts the application. It fixes the thread culture to en-US and refuses a second instance
' through a named mutex. It then points shared help at a .chm file beside the executable and
' checks the stored license key before running the StepByStep form. When the check fails, the
' License dialog is shown once and ValidateLicense runs again, so that dialog is expected to save
' any key it accepts under the same settings section and name. The mutex stays referenced until
' Main returns.
Option Explicit On
Option Strict On

Imports System.Reflection
Imports System.Resources
Imports System.Threading

Imports Galsato.Mark.Springfield.Libraries.LicenseLibrary
Public Class AppMain

    Private Shared textRes As New ResourceManager("Galsato.Mark.Springfield.Apps.SnowballII.AppText", Assembly.GetExecutingAssembly())

    ''' <summary>
    ''' Public and shared so other code can reach it; HelpNamespace is assigned in Main before any
    ''' form runs.
    ''' </summary>
    Public Shared AppHelp As New HelpProvider



    ''' <summary>
    ''' Passed to SerialNumber.ValidateInfraultionKey as the second way a stored key can be
    ''' accepted.
    ''' </summary>
    Public Const LICENSE_PARMS As String = "<LicenseParameters><RSAKeyValue><Modulus>3h01VM5qxnHYJ97lyvOXndKMsXj0v2qw5VgFB27nNGuZJTKfXue0lBOz02hpeS+I7MAQtNNDJdP1xKqElYkJumZsaaedZPy1YZSw/uOPQcUL0hWN/xrAUc2gWBdIfF/JlGdCmsFVALtyAX8n6Qs5c1N2kru4kxPepT0Acm2TS9s=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue><DesignSignature>xbQugH2mU6ktu+Bzejf1MQkQKie73ZAyu/XYQzDA3g6fm0uduUliG3L+ytS6UCsusQfnBp7tjl7/QSkMQEELmqycjMoV8Cgjv1mwSoOOvxOHQ0CobvZkgIVWJAeQkItf6LxhLTCGZKMWVrt+2yWx2v2w9uzL2JQJhN/ltjCOQo4=</DesignSignature><RuntimeSignature>GCSekArhBWOcLPqe1xdvVABSeOCNMtKbEuNSl6tutzKcVwHHk/r0T3XDs4lTjPgqsMgnJffXhpFss01unN2vdYqYLyVKqyqHF6fwwGahJ8BIvDC+YNn+KvyhDb4NchG6kxEDxC3cXio15x9XDJlMdsoOjyas7gqkPDQLBuXvkJA=</RuntimeSignature></LicenseParameters>"
    ''' <summary>
    ''' A key that isValidLicenseKey accepts for this identifier makes ValidateLicense return True.
    ''' </summary>
    Public Const LICENSE_ID As String = "PGSTUNEJACK6"

    Public Const STOCK_CODE As String = "PGSTJREG"

    <System.STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.EnableVisualStyles()
        System.Windows.Forms.Application.DoEvents()


        Dim culture As New System.Globalization.CultureInfo("en-US")
        System.Threading.Thread.CurrentThread.CurrentCulture = culture
        System.Threading.Thread.CurrentThread.CurrentUICulture = culture

        ' Do not allow reloading the application

        Dim m As System.Threading.Mutex
        Dim bIsNewInstance As Boolean
        ' Requesting initial ownership under the product name sets bIsNewInstance to False when
        ' another process already created the mutex, for example on a second launch.
        m = New System.Threading.Mutex(True, System.Windows.Forms.Application.ProductName, bIsNewInstance)
        If Not bIsNewInstance Then
            System.Windows.Forms.MessageBox.Show(String.Format(textRes.GetString("MSG_APP_ALREADY_RUNNING"), System.Windows.Forms.Application.ProductName), System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            System.Windows.Forms.Application.ExitThread()
            Exit Sub
        End If

        ' Set the help file directory to the startup directory
        AppHelp.HelpNamespace = System.Windows.Forms.Application.StartupPath & "\" & System.Windows.Forms.Application.ProductName & ".chm"

        If Not ValidateLicense() Then
            Dim frmLicense As New License
            frmLicense.ShowDialog()
        End If

        If ValidateLicense() Then
            System.Windows.Forms.Application.Run(New StepByStep)


        End If

        ' Keeps the mutex referenced to the end of Main so it is not collected while the message
        ' loop runs.
        GC.KeepAlive(m)

    End Sub

    Public Shared Function ValidateLicense() As Boolean
        Dim bRet As Boolean = False

        ' The empty default means no key is stored, and the result then stays False.
        Dim sRegKey As String = GetSetting(System.Windows.Forms.Application.ProductName, "License", "Key", "")
        If sRegKey.Length > 0 Then
            ' A key that also validates against an empty identifier is rejected with a warning and
            ' is left in storage.
            If Not SerialNumber.isValidLicenseKey("", sRegKey) Then
                If SerialNumber.isValidLicenseKey(LICENSE_ID, sRegKey) Then
                    bRet = True
                ElseIf SerialNumber.ValidateInfraultionKey(LICENSE_PARMS, sRegKey) Then
                    bRet = True
                Else
                    ' A key failing both checks is cleared, so later calls see no key at all.
                    SaveSetting(System.Windows.Forms.Application.ProductName, "License", "Key", "")
                End If
            Else
                System.Windows.Forms.MessageBox.Show(String.Format(textRes.GetString("MSG_HACKED"), vbCrLf, System.Windows.Forms.Application.ProductName), System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            End If
        End If
        Return bRet
    End Function

End Class
