Partial Module QRCode_encode_functions

    ''' <summary>
    ''' Completes the data codewords, splits them into the error-correction blocks of Version and
    ''' ErrorCorrection, appends each block's Reed-Solomon codewords and interleaves them. Length
    ''' comes in as the header bytes that QRCode_Byte_FillUp's Capacity leaves out, and goes out as
    ''' the count of bytes in Data.
    ''' </summary>
    Private Sub QRCode_Byte_ReedSalomon(ByRef Data As Byte(), ByVal Version As Integer, ByVal ErrorCorrection As Integer, ByRef Length As Integer)
        ' Blocks per version (row 0 unused, so rows match version numbers), columns L, M, Q, H.
        Dim Blocks As Integer(,) = {
            {0, 0, 0, 0},
            {1, 1, 1, 1},
            {1, 1, 1, 1},
            {1, 1, 2, 2},
            {1, 2, 2, 4},
            {1, 2, 4, 4},
            {2, 4, 4, 4},
            {2, 4, 6, 5},
            {2, 4, 6, 6},
            {2, 5, 8, 8},
            {4, 5, 8, 8},
            {4, 5, 8, 11},
            {4, 8, 10, 11},
            {4, 9, 12, 16},
            {4, 9, 16, 16},
            {6, 10, 12, 18},
            {6, 10, 17, 16},
            {6, 11, 16, 19},
            {6, 13, 18, 21},
            {7, 14, 21, 25},
            {8, 16, 20, 25},
            {8, 17, 23, 25},
            {9, 17, 23, 34},
            {9, 18, 25, 30},
            {10, 20, 27, 32},
            {12, 21, 29, 35},
            {12, 23, 34, 37},
            {12, 25, 34, 40},
            {13, 26, 35, 42},
            {14, 28, 38, 45},
            {15, 29, 40, 48},
            {16, 31, 43, 51},
            {17, 33, 45, 54},
            {18, 35, 48, 57},
            {19, 37, 51, 60},
            {19, 38, 53, 63},
            {20, 40, 56, 66},
            {21, 43, 59, 70},
            {22, 45, 62, 74},
            {24, 47, 65, 77},
            {25, 49, 68, 81}
        }

        ' All codewords of the symbol: the modules left by the function patterns, over 8.
        Dim Modules As Integer = (16 * Version + 128) * Version + 64
        If Version >= 2 Then
            Dim Alignments As Integer = Version \ 7 + 2
            Modules -= (25 * Alignments - 10) * Alignments - 55
            If Version >= 7 Then Modules -= 36
        End If
        Dim Total As Integer = Modules \ 8
        Dim DataCount As Integer = Data.Length + Length
        Dim BlockCount As Integer = Blocks(Version, ErrorCorrection)
        Dim EcCount As Integer = (Total - DataCount) \ BlockCount
        ' The first blocks are one data codeword shorter than the last DataCount Mod BlockCount.
        Dim ShortLength As Integer = DataCount \ BlockCount
        Dim ShortBlocks As Integer = BlockCount - DataCount Mod BlockCount
        Dim BlockStart = Function(b As Integer) b * ShortLength + Math.Max(0, b - ShortBlocks)

        ' The pad codewords alternate on from where FillUp stopped. The last data byte ends in the
        ' 4-bit terminator, so it is never 236 or 17.
        Dim FilledUp As Integer = Data.Length
        ReDim Preserve Data(DataCount - 1)
        For i As Integer = FilledUp To DataCount - 1
            Data(i) = If(Data(i - 1) = 236, 17, 236)
        Next

        ' Generator polynomial: the product of (x - 2^i) for i = 0 to EcCount - 1, highest term
        ' (always 1) left out.
        Dim Generator(EcCount - 1) As Integer
        Generator(EcCount - 1) = 1
        Dim Root As Integer = 1
        For i As Integer = 0 To EcCount - 1
            For j As Integer = 0 To EcCount - 1
                Generator(j) = QRCode_GF_Multiply(Generator(j), Root)
                If j + 1 < EcCount Then Generator(j) = Generator(j) Xor Generator(j + 1)
            Next
            Root = QRCode_GF_Multiply(Root, 2)
        Next

        ' Each block's EC codewords are the remainder of its data divided by the generator.
        Dim Ec(BlockCount - 1, EcCount - 1) As Integer
        For b As Integer = 0 To BlockCount - 1
            Dim Start As Integer = BlockStart(b)
            Dim BlockLength As Integer = ShortLength + If(b >= ShortBlocks, 1, 0)
            For i As Integer = Start To Start + BlockLength - 1
                Dim Factor As Integer = Data(i) Xor Ec(b, 0)
                For j As Integer = 0 To EcCount - 1
                    Ec(b, j) = If(j + 1 < EcCount, Ec(b, j + 1), 0) Xor QRCode_GF_Multiply(Generator(j), Factor)
                Next
            Next
        Next

        ' Interleave: the i-th data codeword of every block in turn, then the i-th EC codeword.
        Dim Result(Total - 1) As Byte
        Dim Position As Integer = 0
        For i As Integer = 0 To ShortLength
            For b As Integer = 0 To BlockCount - 1
                If i < ShortLength OrElse b >= ShortBlocks Then
                    Result(Position) = Data(BlockStart(b) + i)
                    Position += 1
                End If
            Next
        Next
        For i As Integer = 0 To EcCount - 1
            For b As Integer = 0 To BlockCount - 1
                Result(Position) = CByte(Ec(b, i))
                Position += 1
            Next
        Next

        Data = Result
        Length = Total
    End Sub

    ' Multiplies in GF(256) with the QR code's polynomial x^8 + x^4 + x^3 + x^2 + 1 (0x11D)
    Private Function QRCode_GF_Multiply(ByVal A As Integer, ByVal B As Integer) As Integer
        Dim Result As Integer = 0
        For i As Integer = 7 To 0 Step -1
            Result = (Result << 1) Xor ((Result >> 7) * &H11D)
            If ((B >> i) And 1) = 1 Then Result = Result Xor A
        Next
        Return Result
    End Function

End Module
