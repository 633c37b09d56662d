' A Windows Forms dialog that shows whether the application is registered and accepts a license
' key. On load, RefreshInfo asks AppMain.ValidateLicense for the state and switches the labels,
' buttons and key box between the registered and unregistered layouts. Typing in the masked key
' box enables Register only once the mask is complete. Register checks the key through
' SerialNumber, stores it under the product's "License" / "Key" setting and calls RefreshInfo
' again, so the form redraws from the stored state.
Imports Galsato.Mark.Springfield.Libraries.LicenseLibrary

Public Class License

    ''' <summary>
    ''' Reads localized strings from the AppText resources in this assembly; the format strings take
    ''' the product name and, for some messages, a line break as arguments.
    ''' </summary>
    Dim textRes As New System.Resources.ResourceManager("Galsato.Mark.Springfield.Apps.SnowballII.AppText", _
                                                            System.Reflection.Assembly.GetExecutingAssembly())

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub RefreshInfo()

        Dim key As String

        ' In the registered layout, buying and registering are hidden, and the key box turns
        ' read-only and shows the stored key only if the key is not blank.
        If AppMain.ValidateLicense() Then
            lblThankYou.Text = String.Format(textRes.GetString("REG_THANK_YOU"), Application.ProductName)
            lblMessage.Text = String.Format(textRes.GetString("REG_MESSAGE"), Application.ProductName)
            btnBuy.Visible = False
            btnRegister.Visible = False
            mtbLicenseKey.Text = ""
            mtbLicenseKey.ReadOnly = True

            key = GetSetting(Application.ProductName, "License", "Key", "")
            If key.Trim.Length > 0 Then
                mtbLicenseKey.Text = key
            End If
        Else

            ' Register stays disabled until the key mask is complete; the TextChanged handler
            ' below enables it.
            btnRegister.Enabled = False
            lblThankYou.Text = String.Format(textRes.GetString("REG_REQUIRED"), Application.ProductName)
            lblMessage.Text = String.Format(textRes.GetString("NOREG_MESSAGE"), vbCrLf, Application.ProductName)

        End If
    End Sub

    Private Sub License_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshInfo()
    End Sub

    Private Sub lnkWebsite_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkWebsite.LinkClicked
        Try
            ' If the browser cannot be launched, the error is shown in a message box instead of
            ' propagating.
            System.Diagnostics.Process.Start("http://www.vendor.example")
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click

        Dim sKey As String
        Dim bValid As Boolean

        sKey = mtbLicenseKey.Text

        ' A key that passes validation with an empty product code gets its own message. bValid
        ' then keeps its default False, so the registration-failed message is shown as well.
        If SerialNumber.isValidLicenseKey("", sKey) Then
            MessageBox.Show(String.Format(textRes.GetString("MSG_HACKED"), vbCrLf, Application.ProductName), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            bValid = SerialNumber.isValidLicenseKey("PRODUCT_CODE_PLACEHOLDER", sKey)
        End If

        If bValid Then
            ' The key is saved before RefreshInfo, which revalidates the license and reads the key
            ' back from this setting.
            SaveSetting(Application.ProductName, "License", "Key", sKey)
            RefreshInfo()
        Else
            MessageBox.Show(textRes.GetString("MSG_REG_FAILED"), textRes.GetString("REG_FAILED_CAPTION"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    Private Sub btnBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuy.Click
        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/tunejack.php")
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub mtbLicenseKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mtbLicenseKey.TextChanged
        ' MaskCompleted is True only when every required position of the mask is filled.
        btnRegister.Enabled = mtbLicenseKey.MaskCompleted
    End Sub
End Class
