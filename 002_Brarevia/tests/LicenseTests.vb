Imports Microsoft.Win32
Imports Brarevia.NetTrackBar
Imports Xunit

Public Class LicenseTests

    ' Gives a bar on a shown form focus, as a user does, after a fresh start of the check.
    Private Shared Function DialogsOnFocus() As Integer
        Host.ForgetLicenceCheck()
        Dim bar As New NetTrackBar()
        Using host As New Host(bar)
            bar.Focus()
            Application.DoEvents()
            Return host.Dialogs.Count
        End Using
    End Function

    <Fact>
    Public Sub SetLicenceFeedsTheCheckAndTheRegistryIsReadWhenNoneIsSet()
        ' With the StringTable stand-in the key path and value names are empty, so the check reads
        ' the default value of HKEY_CURRENT_USER.
        Registry.CurrentUser.SetValue("", "stored")
        Try
            License.LicenseName = "name"
            Assert.Equal(1, DialogsOnFocus())
            Assert.Equal("name", License.LicenseName)
            Assert.Equal("", License.LicenseKey)

            License.LicenseName = ""
            Assert.Equal(1, DialogsOnFocus())
            Assert.Equal("stored", License.LicenseName)
            Assert.Equal("stored", License.LicenseUser)
            Assert.Equal("stored", License.LicenseKey)
        Finally
            Registry.CurrentUser.DeleteValue("", False)
            License.LicenseName = ""
            License.LicenseUser = ""
            License.LicenseKey = ""
        End Try
    End Sub

End Class
