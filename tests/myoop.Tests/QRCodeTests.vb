Imports QRCode
Imports QRCode.QRCode_encode

Public Class QRCodeTests
    <Fact>
    Sub ForcedVersion10LevelHMask0DecodesToItsText()
        Dim text As String = "device-id/secret-id/4711"
        Dim image As Bitmap = New QRCode_encode(text, QRCodeErrorCorrectionLevel.H, 5, 5, QRCodeForce.ForceOwnSettings, QRCodeVersion.Version10, QRCodeMask.Mask0).Generate()
        Assert.Equal((57 + 2 * 5) * 5, image.Width)
        Assert.Equal(image.Width, image.Height)
        Assert.Equal(text, Decode(image))
    End Sub
End Class
