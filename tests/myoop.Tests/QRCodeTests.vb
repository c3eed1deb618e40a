Imports QRCode
Imports QRCode.QRCode_encode

Public Class QRCodeTests
    ''' <summary>
    ''' Integers are passed straight into enum parameters; every image is built with tile 2 and
    ''' border 4, which Decode must be given too.
    ''' </summary>
    Private Shared Function Forced(text As String, level As Integer, version As Integer, mask As Integer) As Bitmap
        Return New QRCode_encode(text, level, 2, 4, QRCodeForce.ForceOwnSettings, version, mask).Generate()
    End Function

    Private Shared Function Auto(text As String, level As QRCodeErrorCorrectionLevel) As Bitmap
        Return New QRCode_encode(text, level, 2, 4, QRCodeForce.AutoSettings, QRCodeVersion.Version1, QRCodeMask.Mask0).Generate()
    End Function

    <Fact>
    Sub ForcedVersion10LevelHMask0DecodesToItsText()
        Dim text As String = "device-id/secret-id/4711"
        Dim image As Bitmap = New QRCode_encode(text, QRCodeErrorCorrectionLevel.H, 5, 5, QRCodeForce.ForceOwnSettings, QRCodeVersion.Version10, QRCodeMask.Mask0).Generate()
        ' (57 + 2 × 5) × 5 = 335 pixels, since version 10 is 57 modules wide.
        Assert.Equal((57 + 2 * 5) * 5, image.Width)
        Assert.Equal(image.Width, image.Height)
        Assert.Equal(text, Decode(image, 5, 5))
    End Sub

    <Fact>
    Sub EveryForcedMaskDecodes()
        For mask As Integer = 0 To 7
            ' Every mask 0 to 7 is tried at level M, version 3.
            Assert.Equal("mask " & mask, Decode(Forced("mask " & mask, QRCodeErrorCorrectionLevel.M, 3, mask), 2, 4))
        Next
    End Sub

    <Fact>
    Sub EveryForcedVersionAtEveryLevelDecodes()
        ' All 40 versions × 4 levels = 160 codes, each forced to mask 0.
        For version As Integer = 1 To 40
            For level As Integer = 0 To 3
                Dim text As String = "v" & version & "l" & level
                Assert.Equal(text, Decode(Forced(text, level, version, 0), 2, 4))
            Next
        Next
    End Sub

    <Fact>
    Sub AutoPicksTheSmallestVersionThatFitsWithItsHeader()
        ' Level L version 1 holds 17 characters and needs more than the text's length + 2.
        Assert.Equal((21 + 8) * 2, Auto(New String("a"c, 14), QRCodeErrorCorrectionLevel.L).Width)
        ' 14 + 2 = 16 stays under 17 and keeps version 1 at 58 pixels; 15 + 2 = 17 does not, so
        ' version 2 at 66.
        Assert.Equal((25 + 8) * 2, Auto(New String("a"c, 15), QRCodeErrorCorrectionLevel.L).Width)
        ' Level H version 9 holds 98; from version 10 on the header takes 3.
        Dim full As String = New String("x"c, 95)
        Dim image As Bitmap = Auto(full, QRCodeErrorCorrectionLevel.H)
        ' 95 + 2 = 97 fits version 9, which is 53 modules wide, so (53 + 8) × 2 = 122 pixels.
        Assert.Equal((53 + 8) * 2, image.Width)
        Assert.Equal(full, Decode(image, 2, 4))
        image = Auto(full & "y", QRCodeErrorCorrectionLevel.H)
        ' 96 + 2 = 98 does not, so version 10 at (57 + 8) × 2 = 130 pixels, where even 96 + 3 = 99
        ' characters fit.
        Assert.Equal((57 + 8) * 2, image.Width)
        Assert.Equal(full & "y", Decode(image, 2, 4))
    End Sub

    <Fact>
    Sub RefusesEmptyNonAsciiAndTooLongTexts()
        Assert.Throws(Of ArgumentException)(Function() Forced("", 0, 1, 0))
        Assert.Throws(Of ArgumentException)(Function() Forced("café", 0, 1, 0))
        ' No version at level L fits 2950 characters, so QRCode_GetVersion gives -1 and Generate
        ' throws.
        Assert.Throws(Of ArgumentException)(Function() Auto(New String("a"c, 2950), QRCodeErrorCorrectionLevel.L))
    End Sub
End Class
