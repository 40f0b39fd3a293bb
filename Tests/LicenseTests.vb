Imports Microsoft.Win32
Imports VBdocmanNET

''' <summary>
''' The licence rules that guard the add-in. Runs inside the trial in a temporary home; no code is
''' made or stored.
''' </summary>
Public Class LicenseTests

    Public Sub New()
        TestHome.init()
    End Sub

    Private Shared Sub storeLicence(ByVal name As String, ByVal code As String)
        Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\VBdocman .NET")
        key.SetValue("A", name)
        key.SetValue("B", code)
        key.Close()
    End Sub

    <Fact>
    Public Sub MissingTamperedOrOutdatedLicenceStaysUnregistered()
        Registry.CurrentUser.CreateSubKey("Software").DeleteSubKeyTree("VBdocman .NET", False)
        Assert.False(License.isRegistered())

        ' One character of the stored name changed: its check suffix no longer fits.
        Dim name As String = License.encodeRegistryEntry("Someone")
        Dim tampered As String = If(name(0) = "A"c, "B", "A") & name.Substring(1)
        storeLicence(tampered, License.encodeRegistryEntry("X"))
        Assert.False(License.isRegistered())
        Assert.Equal("", License.licensedTo)

        ' A code issued for an older major version is not taken.
        Dim old As New RegCode
        old.code = "00000000-00000000-00000000-00000000"
        old.majorVersionIssued = License.getMajorVersionNumber() - 1
        storeLicence(name, License.encodeRegistryEntry(old.ToString()))
        Assert.False(License.isRegistered())
        Assert.Equal("Someone", License.licensedTo)
    End Sub

    <Fact>
    Public Sub WrongCodeIsNotValid()
        Assert.False(License.validateRegCode("Someone", "00000000-00000000-00000000-00000000"))
        Assert.False(License.validateRegCode("Someone", ""))
    End Sub

    <Fact>
    Public Sub TrialCountsDaysOfUseAndWarnsNotWithinIt()
        License.loadAllLicenceInfo()
        Assert.InRange(DateProcessor.getActualUsingDays(), 1, License.trialPeriod)
        Assert.False(License.warnTrial(False))
    End Sub
End Class
