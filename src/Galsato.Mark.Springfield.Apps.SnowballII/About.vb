Imports System.Reflection
Imports System.Resources
Public Class About
    Dim textRes As New ResourceManager("Galsato.Mark.Springfield.Apps.SnowballII.AppText", Assembly.GetExecutingAssembly())

    Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        AfterInitialize()
        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Must run after InitializeComponent because it reformats the designer-set control text;
    ''' lnkWeb.Text acts as a format string whose {0} receives the product name.
    ''' </summary>
    Private Sub AfterInitialize()
        lnkWeb.Text = String.Format(lnkWeb.Text, Application.ProductName)
        Me.Text = textRes.GetString("TXT_ABOUT_TITLE") & " " & Application.ProductName
        lblProductName.Text = Application.ProductName
        lblVersion.Text = textRes.GetString("TXT_VERSION") & " " & Application.ProductVersion
        Dim myCopyrightAttribute As AssemblyCopyrightAttribute = Attribute.GetCustomAttribute(Assembly.GetExecutingAssembly, GetType(AssemblyCopyrightAttribute))
        lblCopyright.Text = String.Format(textRes.GetString("TXT_COPYRIGHT"), myCopyrightAttribute.Copyright.ToString)
        Dim myDescriptionAttribute As AssemblyDescriptionAttribute = Attribute.GetCustomAttribute(Assembly.GetExecutingAssembly, GetType(AssemblyDescriptionAttribute))
        lblDescription.Text = myDescriptionAttribute.Description.ToString
    End Sub
    Private Sub lnkWeb_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkWeb.LinkClicked
        Try
            System.Diagnostics.Process.Start("http://www.vendor.example")
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
