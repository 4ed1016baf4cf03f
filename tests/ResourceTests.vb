' Checks that five resource classes each return their expected text for one sample key.
Imports NUnit.Framework

<TestFixture>
Public Class ResourceTests
    <Test>
    Public Sub EachResourceClassReadsItsText()
        ' Each assertion throws on a mismatch, so any classes listed after a failing one stay
        ' unchecked until it passes.
        Assert.AreEqual("File", My.Resources.Globals.Menu_File)
        Assert.AreEqual("Crop", My.Resources.ImageButtons.Crop)
        Assert.AreEqual("License key", My.Resources.LicenseWindows.LicKey)
        Assert.AreEqual("Free edition", My.Resources.AboutDialog.FreeEdition)
        Assert.AreEqual("Album name", My.Resources.FacebookWindow.Label_Albumname)
    End Sub
End Class
