''' <summary>
''' Draws a text as a QR code Bitmap: TileSize pixels a module, with a light border of RandSize
''' modules around it.
''' </summary>
Public Class QRCode_encode

    ''' <summary>
    ''' The values 0 to 3 matter: the tests pass levels as plain integers, so renumbering these
    ''' members changes which level such calls ask for.
    ''' </summary>
    Public Enum QRCodeErrorCorrectionLevel
        L = 0
        M = 1
        Q = 2
        H = 3
    End Enum

    Public Enum QRCodeForce
        ' Draws the version and mask given.
        ForceOwnSettings
        ' Takes the smallest version that the text fits and the mask with the lowest penalty.
        AutoSettings
    End Enum

    ''' <summary>
    ''' Each value equals its version number, because Generate hands the plain integer from
    ''' QRCode_GetVersion to the same QRCode_StartNew parameter that takes this enum in forced mode.
    ''' </summary>
    Public Enum QRCodeVersion
        Version1 = 1
        Version2 = 2
        Version3 = 3
        Version4 = 4
        Version5 = 5
        Version6 = 6
        Version7 = 7
        Version8 = 8
        Version9 = 9
        Version10 = 10
        Version11 = 11
        Version12 = 12
        Version13 = 13
        Version14 = 14
        Version15 = 15
        Version16 = 16
        Version17 = 17
        Version18 = 18
        Version19 = 19
        Version20 = 20
        Version21 = 21
        Version22 = 22
        Version23 = 23
        Version24 = 24
        Version25 = 25
        Version26 = 26
        Version27 = 27
        Version28 = 28
        Version29 = 29
        Version30 = 30
        Version31 = 31
        Version32 = 32
        Version33 = 33
        Version34 = 34
        Version35 = 35
        Version36 = 36
        Version37 = 37
        Version38 = 38
        Version39 = 39
        Version40 = 40
    End Enum

    Public Enum QRCodeMask
        Mask0 = 0
        Mask1 = 1
        Mask2 = 2
        Mask3 = 3
        Mask4 = 4
        Mask5 = 5
        Mask6 = 6
        Mask7 = 7
    End Enum

    Private ReadOnly Text As String
    Private ReadOnly ErrorCorrection As QRCodeErrorCorrectionLevel
    Private ReadOnly TileSize As Integer
    Private ReadOnly RandSize As Integer
    Private ReadOnly Force As QRCodeForce
    Private ReadOnly Version As QRCodeVersion
    Private ReadOnly Mask As QRCodeMask

    ''' <summary>
    ''' Nothing is checked here, so a bad text only throws once Generate runs. The tests expect a
    ''' side of (modules + 2 × RandSize) × TileSize pixels: version 10 (57 modules) with 5 and 5
    ''' gives (57 + 10) × 5 = 335.
    ''' </summary>
    Public Sub New(ByVal Text As String, ByVal ErrorCorrection As QRCodeErrorCorrectionLevel, ByVal TileSize As Integer, ByVal RandSize As Integer, ByVal Force As QRCodeForce, ByVal Version As QRCodeVersion, ByVal Mask As QRCodeMask)
        Me.Text = Text
        Me.ErrorCorrection = ErrorCorrection
        Me.TileSize = TileSize
        Me.RandSize = RandSize
        Me.Force = Force
        Me.Version = Version
        Me.Mask = Mask
    End Sub

    Public Function Generate() As Bitmap
        ' The check runs before either mode; the tests expect an empty text and one holding é to
        ' fail it.
        If Not QRCode_CheckJIS8(Text) Then Throw New ArgumentException("The text must hold one or more ASCII characters.", NameOf(Text))
        ' Forced mode skips QRCode_GetVersion, so the text's length is not matched against the
        ' chosen version here.
        If Force = QRCodeForce.ForceOwnSettings Then Return QRCode_StartNew(Version, TileSize, ErrorCorrection, Text, RandSize, Mask)
        Dim FittingVersion As Integer = QRCode_GetVersion(ErrorCorrection, Text)
        ' -1 means that no version fits; the tests reach it with 2950 characters at level L.
        If FittingVersion = -1 Then Throw New ArgumentException("The text is too long for every version at this error correction level.", NameOf(Text))
        ' The mask goes in as -1 rather than a QRCodeMask member, and the stored Version and Mask
        ' fields play no part on this path.
        Return QRCode_StartNew(FittingVersion, TileSize, ErrorCorrection, Text, RandSize, -1)
    End Function

End Class
