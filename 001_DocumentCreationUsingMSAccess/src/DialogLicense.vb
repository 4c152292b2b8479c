''' <summary>
''' Dialog for entering and activating a license key. It shows the current key and status from
''' LicenseManager, activates the trimmed text, and opens the order page.
''' </summary>
Public Class DialogLicense

	Public Sub New()

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		txtLicense.Text = LicenseManager.License.Key
		SetLicenseStatusText()

	End Sub

	Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click
		lblLicenseStatus.Text = "Verifying license ..."
		LicenseManager.Activate(Trim(txtLicense.Text))
		SetLicenseStatusText()
	End Sub

	Private Sub SetLicenseStatusText()
		lblLicenseStatus.Text = LicenseManager.License.StatusText
	End Sub

	Private Sub btnBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuy.Click
		System.Diagnostics.Process.Start(Helper.UrlCombine("https://www.vendor.example/", "/document-creation-using-microsoft-access/order.htm"))
	End Sub

	Private Sub txtLicense_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLicense.TextChanged
		' Also fires when the constructor sets the key. Spaces count toward Len.
		btnActivate.Enabled = (Len(txtLicense.Text) > 0)
	End Sub

End Class
