' Builds a QR code bitmap from text in byte mode. QRCode_GetVersion picks the smallest version
' whose capacity entry fits the text plus its header, and QRCode_StartNew fills an integer tile
' matrix step by step before rendering it. Data flows through QRCode_AddString, which packs a mode
' nibble, character count and text bytes, then hands them to QRCode_Byte_FillUp,
' QRCode_Byte_ReedSalomon, QRCode_Byte_CvtBinary and QRCode_Bytes_Draw in that order. Reserved
' regions are written both before and after the data and mask steps, format and version bits go in
' last, and VersionUsed and MaskUsed hold the latest call's choices at module level.
Imports System.Drawing
Imports Microsoft.VisualBasic

Partial Module QRCode_encode_functions

    Public ColorDraw As Color = Color.Black
    Public ColorClear As Color = Color.White
    Public ColorError As Color = Color.Red

    ''' <summary>
    ''' Set by QRCode_StartNew to the version and mask of the most recent code, readable by callers
    ''' after it returns.
    ''' </summary>
    Public VersionUsed As Integer = 0
    Public MaskUsed As Integer = 0

    ''' <summary>
    ''' True only when the string is non-empty and every character is in the range 0 to 127; the +
    ''' quantifier makes an empty string return False.
    ''' </summary>
    Function QRCode_CheckJIS8(ByVal TextString As String) As Boolean
        Dim pattern As String = "^[\x00-\x7F]+$"
        Dim rx As New System.Text.RegularExpressions.Regex(pattern)
        Return rx.IsMatch(TextString)
    End Function

    ''' <summary>
    ''' Returns the smallest version from 1 to 40 whose capacity, in the column picked by
    ''' ErrorCorrection (0 to 3), is strictly greater than the text length plus the header size
    ''' QRCode_AddString uses: 2 up to version 9, 3 from version 10, where the count takes two
    ''' bytes. For 15 characters in column 0, version 1 gives 17 &gt; 17, false, so version 2 (32
    ''' &gt; 17) is returned.
    ''' </summary>
    Function QRCode_GetVersion(ByVal ErrorCorrection As Integer, ByVal Textstring As String)
        ' The row index is the version and row 0 is a placeholder. QRCode_Byte_FillUp holds the
        ' same table and uses its entry as the padded byte count, so both copies must stay
        ' identical.
        Dim Capacity As Integer(,) = {
            {0, 0, 0, 0},
            {17, 14, 11, 7},
            {32, 26, 20, 14},
            {53, 42, 32, 24},
            {78, 62, 46, 34},
            {106, 84, 60, 44},
            {134, 106, 74, 58},
            {154, 122, 86, 64},
            {192, 152, 108, 84},
            {230, 180, 130, 98},
            {271, 213, 151, 119},
            {321, 251, 177, 137},
            {367, 287, 203, 155},
            {425, 331, 241, 177},
            {458, 362, 258, 194},
            {520, 412, 292, 220},
            {586, 450, 322, 250},
            {644, 504, 364, 280},
            {718, 560, 394, 310},
            {792, 624, 442, 338},
            {858, 666, 482, 382},
            {929, 711, 509, 403},
            {1003, 779, 565, 439},
            {1091, 857, 611, 461},
            {1171, 911, 661, 511},
            {1273, 997, 715, 535},
            {1367, 1059, 751, 593},
            {1465, 1125, 805, 625},
            {1528, 1190, 868, 658},
            {1628, 1264, 908, 698},
            {1732, 1370, 982, 742},
            {1840, 1452, 1030, 790},
            {1952, 1538, 1112, 842},
            {2068, 1628, 1168, 898},
            {2188, 1722, 1228, 958},
            {2303, 1809, 1283, 983},
            {2431, 1911, 1351, 1051},
            {2563, 1989, 1423, 1093},
            {2699, 2099, 1499, 1139},
            {2809, 2213, 1579, 1219},
            {2953, 2331, 1663, 1273}
        }

        For i As Integer = 1 To 40
            If i <= 9 Then
                If Capacity(i, ErrorCorrection) > Textstring.Length + 2 Then
                    Return i
                End If
            Else
                If Capacity(i, ErrorCorrection) > Textstring.Length + 3 Then
                    Return i
                End If
            End If
        Next

        'string capacity is > than max version size for given error
        'correction level.
        Return -1
    End Function

    Function QRCode_StartNew(ByVal Version As Integer, ByVal TileSize As Integer, ByVal ErrorCorrection As Integer, ByVal TextString As String, ByVal RandSize As Integer, Optional ByVal MaskForce As Integer = 0) As Bitmap
        'QRCode size (including background) is
        'define as the (Version * 4 + 17) * TileSize + RandSize*2*TileSize
        Dim Size As Integer = (Version * 4 + 17) * TileSize + RandSize * 2 * TileSize
        ' With Version 1, TileSize 4 and RandSize 2 the bitmap is 21*4 + 2*2*4 = 100 pixels
        ' square.
        Dim Bm As New Bitmap(Size, Size)
        Dim FP = New FastPixel(Bm)

        Dim QRCodeSize As Integer = Version * 4 + 17
        ' The upper bound is QRCodeSize, so each axis has QRCodeSize+1 entries. The placement code
        ' addresses modules from 1 to QRCodeSize, as the Size - i coordinates in
        ' QRCode_Add_FormatString show.
        Dim QRCode(QRCodeSize, QRCodeSize) As Integer
        Dim Mask As Integer = 0

        VersionUsed = Version
        QRCode.Initialize()

        '1.1 Draw Reserve Regions for Position Detection
        QRCode_Alignment_Draw(TileSize, QRCodeSize, Version, QRCode)
        QRCode_Reserve_Information(TileSize, Version, QRCodeSize, QRCode)

        '2 Add String to QR Code (Byte Level)
        QRCode_AddString(TileSize, QRCodeSize, TextString, Version, ErrorCorrection, QRCode)

        '3 Add Mask on Top of String (XOR)
        Mask = QRCode_Mask(TileSize, QRCodeSize, QRCode, MaskForce)
        ' MaskUsed is recorded only once QRCode_Mask has returned its choice, while VersionUsed is
        ' set at the start.
        MaskUsed = Mask

        '4. Add Information to the unreserve space
        QRCode_Alignment_Draw(TileSize, QRCodeSize, Version, QRCode)
        QRCode_Reserve_Information(TileSize, Version, QRCodeSize, QRCode)

        ' Format bits depend on the chosen mask, so they can only be written after QRCode_Mask
        ' returns.
        QRCode_Add_FormatString(TileSize, QRCodeSize, Mask, ErrorCorrection, QRCode)
        QRCode_Add_VersonString(TileSize, QRCodeSize, Version, QRCode)

        ' Rendering goes through FastPixel between Lock and Unlock; the returned Bm is the bitmap
        ' FP wraps.
        FP.Lock()
        QRCode_Draw_QRCode(TileSize, QRCodeSize, QRCode, RandSize, FP)
        FP.Unlock(True)

        Return Bm
    End Function

    Private Sub QRCode_Add_FormatString(ByVal TileSize As Integer, ByVal Size As Integer, ByVal Mask As Integer, ByVal ErrorCorrection As Integer, ByRef QRCode(,) As Integer)
        Dim FormatString As UShort = 0
        ' Rows are ErrorCorrection 0 to 3 and columns are masks 0 to 7, each entry a 15-bit
        ' pattern. For example, ErrorCorrection 2 with mask 5 selects 8579, and out-of-range
        ' arguments throw IndexOutOfRangeException.
        Dim FormatTable As UShort(,) = {
            {30660, 29427, 32170, 30877, 26159, 25368, 27713, 26998},
            {21522, 20773, 24188, 23371, 17913, 16590, 20375, 19104},
            {13663, 12392, 16177, 14854, 9396, 8579, 11994, 11245},
            {5769, 5054, 7399, 6608, 1890, 597, 3340, 2107}
        }

        FormatString = FormatTable(ErrorCorrection, Mask)

        'Format information next to the top left finder pattern
        For i As Integer = 1 To 6
            ' In the first copy, bits 0 to 5 go to (9,1)..(9,6) and bits 14 down to 9 go to
            ' (1,9)..(6,9). Index 7 on both lines is skipped, and bits 8, 7 and 6 fill (8,9),
            ' (9,9) and (9,8) below.
            If ((FormatString >> (i - 1)) And 1) = 1 Then
                QRCode_Draw_Tile(TileSize, 9, i, QRCode)
            Else
                QRCode_Clear_Tile(TileSize, 9, i, QRCode)
            End If
            If ((FormatString >> (14 - i + 1)) And 1) = 1 Then
                QRCode_Draw_Tile(TileSize, i, 9, QRCode)
            Else
                QRCode_Clear_Tile(TileSize, i, 9, QRCode)
            End If
        Next

        If ((FormatString >> 8) And 1) = 1 Then
            QRCode_Draw_Tile(TileSize, 8, 9, QRCode)
        Else
            QRCode_Clear_Tile(TileSize, 8, 9, QRCode)
        End If
        If ((FormatString >> 7) And 1) = 1 Then
            QRCode_Draw_Tile(TileSize, 9, 9, QRCode)
        Else
            QRCode_Clear_Tile(TileSize, 9, 9, QRCode)
        End If
        If ((FormatString >> 6) And 1) = 1 Then
            QRCode_Draw_Tile(TileSize, 9, 8, QRCode)
        Else
            QRCode_Clear_Tile(TileSize, 9, 8, QRCode)
        End If

        'Format information next to the other finder patterns
        For i As Integer = 0 To 6
            ' In the second copy, bits 0 to 7 run from (Size,9) to (Size-7,9) and bits 14 down to
            ' 8 run from (9,Size) to (9,Size-6), so each of the 15 bits is placed twice.
            If ((FormatString >> i) And 1) = 1 Then
                QRCode_Draw_Tile(TileSize, Size - i, 9, QRCode)
            Else
                QRCode_Clear_Tile(TileSize, Size - i, 9, QRCode)
            End If
            If ((FormatString >> (14 - i)) And 1) = 1 Then
                QRCode_Draw_Tile(TileSize, 9, Size - i, QRCode)
            Else
                QRCode_Clear_Tile(TileSize, 9, Size - i, QRCode)
            End If
        Next

        If ((FormatString >> 7) And 1) = 1 Then
            QRCode_Draw_Tile(TileSize, Size - 7, 9, QRCode)
        Else
            QRCode_Clear_Tile(TileSize, Size - 7, 9, QRCode)
        End If
    End Sub

    ''' <summary>
    ''' Writes the 18-bit version pattern twice, mirrored across the diagonal: bit (i-1)*3+j goes to
    ''' (i, Size-10+j) and (Size-10+j, i). For version 7 (Size 45), bit 4 lands at (2,36) and
    ''' (36,2).
    ''' </summary>
    Private Sub QRCode_Add_VersonString(ByVal TileSize As Integer, ByVal Size As Integer, ByVal Version As Integer, ByRef QRCode(,) As Integer)
        Dim VersionString As UInteger = 0
        ' Indexed directly by version 0 to 40; indices 0 to 6 are zero, which the check below uses
        ' to skip smaller versions.
        Dim VersionTable As UInteger() = {
            0, 0, 0, 0, 0, 0, 0,
            31892, 34236, 39577, 42195, 48118, 51042, 55367, 58893, 63784,
            68472, 70749, 76311, 79154, 84390, 87683, 92361, 96236, 102084,
            102881, 110507, 110734, 117786, 119615, 126325, 127568, 133589, 136944,
            141498, 145311, 150283, 152622, 158308, 161089, 167017
        }

        VersionString = VersionTable(Version)

        'Only versions 7 and up carry version information
        If VersionString <> 0 Then
            For i As Integer = 1 To 6
                For j As Integer = 0 To 2
                    If ((VersionString >> ((i - 1) * 3 + j)) And 1) = 1 Then
                        QRCode_Draw_Tile(TileSize, i, Size - 8 - 2 + j, QRCode)
                        QRCode_Draw_Tile(TileSize, Size - 8 - 2 + j, i, QRCode)
                    Else
                        QRCode_Clear_Tile(TileSize, i, Size - 8 - 2 + j, QRCode)
                        QRCode_Clear_Tile(TileSize, Size - 8 - 2 + j, i, QRCode)
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Length holds the header size in bytes (2 or 3) and is passed on to the error-correction and
    ''' bit-expansion steps.
    ''' </summary>
    Private Sub QRCode_AddString(ByVal TileSize As Integer, ByVal Size As Integer, ByVal Text As String, ByVal Version As Integer, ByVal ErrorCorrection As Integer, ByRef QRCode(,) As Integer)
        Dim Data As Byte() = {0}
        Dim Length As Integer
        Dim TextBytes As Byte()

        TextBytes = QRCode_String_to_binary(Text, Version)
        Length = 0

        'Mode indicator (byte mode) and character count
        Data(0) = 4
        Select Case Version
            Case 1 To 9
                ReDim Preserve Data(1)
                Data(1) = CByte(Text.Length And 255)
                Length = 2
            Case 10 To 40
                ' The count takes two bytes, high then low; 300 characters gives 1 and 44.
                ReDim Preserve Data(4)
                Data(1) = CByte(Text.Length \ 256)
                Data(2) = CByte(Text.Length And 255)
                Length = 3
        End Select

        ' Data gets TextBytes.Length + 5 slots. The text is copied right after the header and the
        ' trailing slots stay zero, leaving room for the 4-bit shift.
        ReDim Preserve Data(TextBytes.Length + 4)
        TextBytes.CopyTo(Data, Length)

        'Shift everything by 4 bits behind the mode indicator
        Data(0) = CByte((Data(0) << 4) And 240)
        ' Every byte after the first moves up by 4 bits, so the stream becomes the mode value 0100
        ' followed directly by the count and text bits, with a zero nibble at the end. For 31
        ' characters at version 1, Data(0) becomes &H41 and Data(1) becomes &HF0 OR the high
        ' nibble of the first text byte.
        For i As Integer = 0 To Data.Length - 2
            Data(i) = CByte((Data(i) And 240) Or ((Data(i + 1) >> 4) And 15))
            Data(i + 1) = CByte((Data(i + 1) << 4) And 240)
        Next

        ' The last used index is Text.Length + Length - 1, counting one byte per character after
        ' the header. For 10 characters at version 1 that is index 11, so padding starts at 12.
        QRCode_Byte_FillUp(Data, Version, Text.Length + Length - 1, ErrorCorrection)
        QRCode_Byte_ReedSalomon(Data, Version, ErrorCorrection, Length)
        QRCode_Byte_CvtBinary(Data, Version, Length)
        QRCode_Bytes_Draw(TileSize, Data, Size, QRCode)
    End Sub

    ''' <summary>
    ''' Expands the first Length bytes of Data into one 0/1 byte per bit, appends the version's
    ''' remainder bits as zeros, and replaces Data with that array; Length comes back as the array's
    ''' last index.
    ''' </summary>
    Private Sub QRCode_Byte_CvtBinary(ByRef Data As Byte(), ByVal Version As Integer, ByRef Length As Integer)
        Dim Bits As Byte()
        Dim RemainderBits As Integer() = {
            0, 0, 7, 7, 7, 7, 7, 0, 0, 0,
            0, 0, 0, 0, 3, 3, 3, 3, 3, 3,
            3, 4, 4, 4, 4, 4, 4, 4, 3, 3,
            3, 3, 3, 3, 3, 0, 0, 0, 0, 0,
            0
        }

        ReDim Bits(Length * 8)

        For i As Integer = 0 To Length - 1
            For j As Integer = 0 To 7
                ' Bit j of byte i goes to position i*8 + 7 - j, so the most significant bit comes
                ' first; byte &H80 yields 1 followed by seven 0s.
                Bits(i * 8 + (7 - j)) = CByte((Data(i) >> j) And 1)
            Next
        Next

        ' With Length 10 at version 2 (entry 7), indices 0..79 come from the bytes and 80..87 are
        ' zeros, and Length returns as 87.
        If RemainderBits(Version) > 0 Then
            ReDim Preserve Bits(Bits.Length - 1 + RemainderBits(Version))
            For i As Integer = Length * 8 To Length * 8 + RemainderBits(Version)
                Bits(i) = 0
            Next
        End If

        Length = Bits.Length - 1
        ReDim Data(Length)
        Bits.CopyTo(Data, 0)
    End Sub

    ''' <summary>
    ''' Resizes Data to exactly the capacity-table byte count for this version and error level, then
    ''' fills every index after Length with alternating 236 and 17.
    ''' </summary>
    Private Sub QRCode_Byte_FillUp(ByRef Data As Byte(), ByVal Version As Integer, ByRef Length As Integer, ByVal ErrorCorrection As Integer)
        Dim MaxLength As Integer
        Dim Capacity As Integer(,) = {
            {0, 0, 0, 0},
            {17, 14, 11, 7},
            {32, 26, 20, 14},
            {53, 42, 32, 24},
            {78, 62, 46, 34},
            {106, 84, 60, 44},
            {134, 106, 74, 58},
            {154, 122, 86, 64},
            {192, 152, 108, 84},
            {230, 180, 130, 98},
            {271, 213, 151, 119},
            {321, 251, 177, 137},
            {367, 287, 203, 155},
            {425, 331, 241, 177},
            {458, 362, 258, 194},
            {520, 412, 292, 220},
            {586, 450, 322, 250},
            {644, 504, 364, 280},
            {718, 560, 394, 310},
            {792, 624, 442, 338},
            {858, 666, 482, 382},
            {929, 711, 509, 403},
            {1003, 779, 565, 439},
            {1091, 857, 611, 461},
            {1171, 911, 661, 511},
            {1273, 997, 715, 535},
            {1367, 1059, 751, 593},
            {1465, 1125, 805, 625},
            {1528, 1190, 868, 658},
            {1628, 1264, 908, 698},
            {1732, 1370, 982, 742},
            {1840, 1452, 1030, 790},
            {1952, 1538, 1112, 842},
            {2068, 1628, 1168, 898},
            {2188, 1722, 1228, 958},
            {2303, 1809, 1283, 983},
            {2431, 1911, 1351, 1051},
            {2563, 1989, 1423, 1093},
            {2699, 2099, 1499, 1139},
            {2809, 2213, 1579, 1219},
            {2953, 2331, 1663, 1273}
        }

        MaxLength = Capacity(Version, ErrorCorrection)
        ' ReDim Preserve keeps the existing bytes up to index MaxLength-1 and drops any beyond it.
        ReDim Preserve Data(MaxLength - 1)

        'Pad with the alternating fill bytes 236 and 17
        While Length < MaxLength - 1
            ' Each pass writes 236 and, if room remains, 17; the exit check ends the loop when 236
            ' has filled the last index. With MaxLength 17 and Length 11, indices 12..16 become
            ' 236, 17, 236, 17, 236.
            Length += 1
            Data(Length) = 236
            Length += 1
            If Length >= Data.Length Then
                Exit While
            End If
            Data(Length) = 17
        End While
    End Sub

End Module
