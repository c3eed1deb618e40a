Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>
''' Writes the pixels of a Bitmap through one buffer: Lock copies them out, SetPixel and Clear
''' change the buffer, and Unlock(True) copies it back into the bitmap.
''' </summary>
Friend Class FastPixel
    Private ReadOnly Image As Bitmap
    Private Data As BitmapData
    Private Pixels As Integer()

    Public Sub New(ByVal Image As Bitmap)
        Me.Image = Image
    End Sub

    Public Sub Lock()
        Data = Image.LockBits(New Rectangle(0, 0, Image.Width, Image.Height), ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        ReDim Pixels((Data.Stride \ 4) * Image.Height - 1)
        Marshal.Copy(Data.Scan0, Pixels, 0, Pixels.Length)
    End Sub

    Public Sub Unlock(ByVal SetPixels As Boolean)
        If SetPixels Then Marshal.Copy(Pixels, 0, Data.Scan0, Pixels.Length)
        Image.UnlockBits(Data)
    End Sub

    Public Sub Clear(ByVal PixelColor As Color)
        Dim Argb As Integer = PixelColor.ToArgb()
        For i As Integer = 0 To Pixels.Length - 1
            Pixels(i) = Argb
        Next
    End Sub

    Public Sub SetPixel(ByVal X As Integer, ByVal Y As Integer, ByVal PixelColor As Color)
        Pixels(Y * (Data.Stride \ 4) + X) = PixelColor.ToArgb()
    End Sub
End Class
