''' <summary>
''' preferences.xml: the copy made from the add-in's resource, saving, and the ribbon controls it
''' hides.
''' </summary>
Public Class PreferencesTests

    <Fact>
    Public Sub HidingAButtonInThePreferencesHidesItInTheRibbon()
        Using host As New AccessTestHost()
            File.Delete(New Preferences().PreferenceFullFilename)
            Dim prefs As New Preferences()
            Assert.True(prefs.ControlVisible("grpManage"))
            Assert.True(host.Visible("Manage"))
            prefs.XmlDoc.SelectSingleNode("//button[@id='Manage']").Attributes("visible").Value = "False"
            prefs.Suffix = "_#"
            prefs.Save()
            Assert.False(host.Visible("Manage"))
            Assert.Equal("_#", New Preferences().Suffix)
            ' An id the preferences do not list reads as hidden.
            Assert.False(host.Visible("Unknown"))
            File.Delete(prefs.PreferenceFullFilename)
        End Using
    End Sub
End Class
