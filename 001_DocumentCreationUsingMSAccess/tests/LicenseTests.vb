''' <summary>
''' The offline licence: no file, the installer's setup key, activation and the key's date.
''' </summary>
Public Class LicenseTests

    ''' <summary>
    ''' license.txt in the app data folder is both read by Initialize and, as the dialog test
    ''' checks, rewritten by activation.
    ''' </summary>
    Private Shared ReadOnly LicenseFile As String = Path.Combine(AppSettings.AppDataFolder(), "license.txt")

    <Fact>
    Public Sub NoLicenceFileReadsAsExpired()
        ' With the file deleted, Initialize must leave the add-in unlicensed with a License whose
        ' DaysLeft is 0.
        File.Delete(LicenseFile)
        LicenseManager.Initialize()
        Assert.False(LicenseManager.IsLicensed)
        Assert.Equal(0, LicenseManager.License.DaysLeft)
    End Sub

    <Fact>
    Public Sub SetupKeyBecomesAThirtyDayTrial()
        ' The installer's key: 1, 9, 5, 6 at positions 1, 9, 5, 6 of the bare key.
        File.WriteAllText(LicenseFile, "A1AAA5-6AA9AA-AAAAAA-AAAAAA-AAAAAA")
        LicenseManager.Initialize()
        Assert.True(LicenseManager.IsLicensed)
        ' DaysLeft may be 30 or 31, but DecodeDate of the stored key must be exactly today plus
        ' thirty days.
        Assert.InRange(LicenseManager.License.DaysLeft, 30, 31)
        Assert.Equal(Today.AddDays(30), LicenseManager.License.DecodeDate(LicenseManager.License.Key))
    End Sub

    <Fact>
    Public Sub LicenseDialogActivatesAKeyAndRefusesATooShortSetupLikeKey()
        File.Delete(LicenseFile)
        LicenseManager.Initialize()
        ' EncodeDate gives a key for a date 100 days ahead, which must count as licensed.
        Dim key = License.EncodeDate(Today.AddDays(100))
        Using dialog As New DialogLicense()
            dialog.Show()
            Dim expired = dialog.lblLicenseStatus.Text
            ' The key is entered with a space on each side. The file must then hold the bare key,
            ' and the status label must change from its expired text to the licence's StatusText.
            dialog.txtLicense.Text = " " & key & " "
            dialog.btnActivate.PerformClick()
            Assert.Equal(key, File.ReadAllText(LicenseFile))
            Assert.True(LicenseManager.IsLicensed)
            Assert.NotEqual(expired, dialog.lblLicenseStatus.Text)
            Assert.Equal(LicenseManager.License.StatusText, dialog.lblLicenseStatus.Text)
            ' "01" is refused: after the click the file still holds the key activated before.
            dialog.txtLicense.Text = "01"
            dialog.btnActivate.PerformClick()
            Assert.Equal(key, File.ReadAllText(LicenseFile))
        End Using
    End Sub

    <Fact>
    Public Sub KeyWithoutADateOrTooFarAheadGivesNoDays()
        ' An empty key is refused outright. The next two keys are accepted by Activate yet leave
        ' IsLicensed False: one has no date and the other is dated 400 days ahead.
        Assert.False(LicenseManager.Activate(""))
        Assert.True(LicenseManager.Activate("ZZZZZZ-ZZZZZZ-ZZZZZZ"))
        Assert.False(LicenseManager.IsLicensed)
        Assert.True(LicenseManager.Activate(License.EncodeDate(Today.AddDays(400))))
        Assert.False(LicenseManager.IsLicensed)
    End Sub
End Class
