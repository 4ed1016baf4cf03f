' Checks that ParseColor reads nine digits as three-digit red, green and blue parts and rejects
' shorter text, and that DrawIconAt paints an icon at its own size from the top-left corner of the
' graphics.
Imports System.Drawing
Imports NUnit.Framework
Imports Configuration

<TestFixture>
Public Class ColorTests
    <Test>
    Public Sub ParsedColourIsDrawnAsAnIcon()
        ' The digits 255, 128 and 000 give red 255, green 128 and blue 0.
        Dim colour As Color = AesCipher.ColorConverter.ParseColor("255128000")
        Assert.AreEqual(Color.FromArgb(255, 128, 0).ToArgb(), colour.ToArgb())
        Dim source As New Bitmap(16, 16)
        Using g As Graphics = Graphics.FromImage(source)
            g.Clear(colour)
        End Using
        Dim icon As Icon = Icon.FromHandle(source.GetHicon())
        Dim target As New Bitmap(32, 32)
        Using g As Graphics = Graphics.FromImage(target)
            g.Clear(Color.Black)
            AesCipher.ColorConverter.DrawIconAt(icon, g)
        End Using
        ' The 16 by 16 icon covers (0,0) and (15,15) but not (20,20), which keeps the black
        ' background.
        Assert.AreEqual(colour.ToArgb(), target.GetPixel(0, 0).ToArgb())
        Assert.AreEqual(colour.ToArgb(), target.GetPixel(15, 15).ToArgb())
        Assert.AreEqual(Color.Black.ToArgb(), target.GetPixel(20, 20).ToArgb())
    End Sub

    <Test>
    Public Sub ParseColorRejectsTextShorterThanNineCharacters()
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() AesCipher.ColorConverter.ParseColor("25512800"))
    End Sub
End Class
