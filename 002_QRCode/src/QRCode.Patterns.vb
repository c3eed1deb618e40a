' Builds the fixed patterns of a QR-style symbol into an integer grid and then turns that grid
' into an image. Each cell holds 1 for dark, -1 for light, or any other value for a cell not yet
' set. The draw and clear helpers take 1-based coordinates and write into the 0-based array.
' QRCode_Alignment_Draw places timing lines, three 7×7 corner patterns, the version-dependent 5×5
' patterns and one fixed dark cell, in an order where later writes overwrite earlier ones.
' QRCode_Draw_QRCode then paints each cell as a TileSize square inside a margin.
Partial Module QRCode_encode_functions

    ''' <summary>
    ''' Draws a 7×7 pattern whose top-left cell is at 1-based (XPosition, YPosition): a dark outer
    ''' ring, a light ring inside it and a dark 3×3 core. It then clears a one-cell light border
    ''' around it, clipped to the grid.
    ''' </summary>
    Private Sub QRCode_Alignment_Big(ByVal TileSize As Integer, ByVal XPosition As Integer, ByVal YPosition As Integer, ByVal Size As Integer, ByRef QRCode(,) As Integer)
        For x As Integer = XPosition To XPosition + 6
            QRCode_Draw_Tile(TileSize, x, YPosition, QRCode)
            QRCode_Draw_Tile(TileSize, x, YPosition + 6, QRCode)
        Next
        For y As Integer = YPosition To YPosition + 6
            QRCode_Draw_Tile(TileSize, XPosition, y, QRCode)
            QRCode_Draw_Tile(TileSize, XPosition + 6, y, QRCode)
        Next
        For x As Integer = XPosition + 1 To XPosition + 5
            QRCode_Clear_Tile(TileSize, x, YPosition + 1, QRCode)
            QRCode_Clear_Tile(TileSize, x, YPosition + 5, QRCode)
        Next
        For y As Integer = YPosition + 1 To YPosition + 5
            QRCode_Clear_Tile(TileSize, XPosition + 1, y, QRCode)
            QRCode_Clear_Tile(TileSize, XPosition + 5, y, QRCode)
        Next
        For x As Integer = XPosition + 2 To XPosition + 4
            For y As Integer = YPosition + 2 To YPosition + 4
                QRCode_Draw_Tile(TileSize, x, y, QRCode)
            Next
        Next
        'The neighbouring tiles around the pattern need to be cleared.
        For x As Integer = XPosition - 1 To XPosition + 7
            ' Keeps border cells inside the 1-based range 1..Size. For the pattern at (1,1),
            ' column and row 0 are skipped, so only row and column 8 are cleared. For the pattern
            ' at (Size-6, 1), column Size+1 is skipped.
            If x > 0 And x <= Size Then
                If YPosition - 1 > 0 Then
                    QRCode_Clear_Tile(TileSize, x, YPosition - 1, QRCode)
                End If
                If YPosition + 7 <= Size Then
                    QRCode_Clear_Tile(TileSize, x, YPosition + 7, QRCode)
                End If
            End If
        Next
        For y As Integer = YPosition - 1 To YPosition + 7
            If y > 0 And y <= Size Then
                If XPosition - 1 > 0 Then
                    QRCode_Clear_Tile(TileSize, XPosition - 1, y, QRCode)
                End If
                If XPosition + 7 <= Size Then
                    QRCode_Clear_Tile(TileSize, XPosition + 7, y, QRCode)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws a 5×5 pattern: a dark ring, a light ring and one dark centre cell. Unlike the 7×7
    ''' pattern it has no bounds checks, so the caller must keep the whole block inside the grid.
    ''' </summary>
    Private Sub QRCode_Alignment_Small(ByVal TileSize As Integer, ByVal XPosition As Integer, ByVal YPosition As Integer, ByRef QRCode(,) As Integer)
        For x As Integer = XPosition To XPosition + 4
            QRCode_Draw_Tile(TileSize, x, YPosition, QRCode)
            QRCode_Draw_Tile(TileSize, x, YPosition + 4, QRCode)
        Next
        For y As Integer = YPosition To YPosition + 4
            QRCode_Draw_Tile(TileSize, XPosition, y, QRCode)
            QRCode_Draw_Tile(TileSize, XPosition + 4, y, QRCode)
        Next
        For x As Integer = XPosition + 1 To XPosition + 3
            QRCode_Clear_Tile(TileSize, x, YPosition + 1, QRCode)
            QRCode_Clear_Tile(TileSize, x, YPosition + 3, QRCode)
        Next
        For y As Integer = YPosition + 1 To YPosition + 3
            QRCode_Clear_Tile(TileSize, XPosition + 1, y, QRCode)
            QRCode_Clear_Tile(TileSize, XPosition + 3, y, QRCode)
        Next
        QRCode_Draw_Tile(TileSize, XPosition + 2, YPosition + 2, QRCode)
    End Sub

    Private Sub QRCode_Timing(ByVal TileSize As Integer, ByVal Size As Integer, ByRef QRCode(,) As Integer)
        ' Size is 17+4×Version, so it is odd and Size-8 is odd. Each step therefore draws an odd
        ' index and clears the even index after it. For Size 21, i runs 9, 11, 13, which draws 9,
        ' 11, 13 and clears 10, 12, 14 on 1-based row 7 and on 1-based column 7.
        For i As Integer = 9 To Size - 8 Step 2
            'Draw and clear alternating tiles for timing
            QRCode_Draw_Tile(TileSize, i, 7, QRCode)
            QRCode_Clear_Tile(TileSize, i + 1, 7, QRCode)
            QRCode_Draw_Tile(TileSize, 7, i, QRCode)
            QRCode_Clear_Tile(TileSize, 7, i + 1, QRCode)
        Next i
    End Sub

    Private Sub QRCode_Alignment_Draw(ByVal TileSize As Integer, ByVal Size As Integer, ByVal Version As Integer, ByRef QRCode(,) As Integer)
        ' For version 1, or any version outside 2..40, AlignLocations stays 0. The loops below
        ' then place no small patterns, and this placeholder is never indexed.
        Dim AlignmentLocations_Version() As Integer = {0}
        Dim AlignLocations As Integer = 0
        Select Case Version
            ' Each entry is a 0-based centre coordinate. The same list serves both axes, and every
            ' x/y pairing from it is a candidate centre.
            Case 2 : AlignmentLocations_Version = {6, 18}
            Case 3 : AlignmentLocations_Version = {6, 22}
            Case 4 : AlignmentLocations_Version = {6, 26}
            Case 5 : AlignmentLocations_Version = {6, 30}
            Case 6 : AlignmentLocations_Version = {6, 34}
            Case 7 : AlignmentLocations_Version = {6, 22, 38}
            Case 8 : AlignmentLocations_Version = {6, 24, 42}
            Case 9 : AlignmentLocations_Version = {6, 26, 46}
            Case 10 : AlignmentLocations_Version = {6, 28, 50}
            Case 11 : AlignmentLocations_Version = {6, 30, 54}
            Case 12 : AlignmentLocations_Version = {6, 32, 58}
            Case 13 : AlignmentLocations_Version = {6, 34, 62}
            Case 14 : AlignmentLocations_Version = {6, 26, 46, 66}
            Case 15 : AlignmentLocations_Version = {6, 26, 48, 70}
            Case 16 : AlignmentLocations_Version = {6, 26, 50, 74}
            Case 17 : AlignmentLocations_Version = {6, 30, 54, 78}
            Case 18 : AlignmentLocations_Version = {6, 30, 56, 82}
            Case 19 : AlignmentLocations_Version = {6, 30, 58, 86}
            Case 20 : AlignmentLocations_Version = {6, 34, 62, 90}
            Case 21 : AlignmentLocations_Version = {6, 28, 50, 72, 94}
            Case 22 : AlignmentLocations_Version = {6, 26, 50, 74, 98}
            Case 23 : AlignmentLocations_Version = {6, 30, 54, 78, 102}
            Case 24 : AlignmentLocations_Version = {6, 28, 54, 80, 106}
            Case 25 : AlignmentLocations_Version = {6, 32, 58, 84, 110}
            Case 26 : AlignmentLocations_Version = {6, 30, 58, 86, 114}
            Case 27 : AlignmentLocations_Version = {6, 34, 62, 90, 118}
            Case 28 : AlignmentLocations_Version = {6, 26, 50, 74, 98, 122}
            Case 29 : AlignmentLocations_Version = {6, 30, 54, 78, 102, 126}
            Case 30 : AlignmentLocations_Version = {6, 26, 52, 78, 104, 130}
            Case 31 : AlignmentLocations_Version = {6, 30, 56, 82, 108, 134}
            Case 32 : AlignmentLocations_Version = {6, 34, 60, 86, 112, 138}
            Case 33 : AlignmentLocations_Version = {6, 30, 58, 86, 114, 142}
            Case 34 : AlignmentLocations_Version = {6, 34, 62, 90, 118, 146}
            Case 35 : AlignmentLocations_Version = {6, 30, 54, 78, 102, 126, 150}
            Case 36 : AlignmentLocations_Version = {6, 24, 50, 76, 102, 128, 154}
            Case 37 : AlignmentLocations_Version = {6, 28, 54, 80, 106, 132, 158}
            Case 38 : AlignmentLocations_Version = {6, 32, 58, 84, 110, 136, 162}
            Case 39 : AlignmentLocations_Version = {6, 26, 54, 82, 110, 138, 166}
            Case 40 : AlignmentLocations_Version = {6, 30, 58, 86, 114, 142, 170}
        End Select
        Select Case Version
            Case 2 To 6 : AlignLocations = 2
            Case 7 To 13 : AlignLocations = 3
            Case 14 To 20 : AlignLocations = 4
            Case 21 To 27 : AlignLocations = 5
            Case 28 To 34 : AlignLocations = 6
            Case 35 To 40 : AlignLocations = 7
        End Select
        ' Timing lines go in first, so the big patterns' light borders and any small pattern that
        ' lands on the timing row or column overwrite those cells.
        QRCode_Timing(TileSize, Size, QRCode)
        QRCode_Alignment_Big(TileSize, 1, 1, Size, QRCode)
        QRCode_Alignment_Big(TileSize, Size - 6, 1, Size, QRCode)
        QRCode_Alignment_Big(TileSize, 1, Size - 6, Size, QRCode)
        For i As Integer = 1 To AlignLocations
            For j As Integer = 1 To AlignLocations
                ' Skips the three pairings that fall on the corner 7×7 patterns: first/first,
                ' first x with last y, and last x with first y. The pairing last/last is still
                ' drawn.
                If Not (j = 1 And i = 1 Or j = AlignLocations And i = 1 Or i = AlignLocations And j = 1) Then
                    ' Turns a 0-based centre into the 1-based top-left cell: for centre 6, 6-1 =
                    ' 5, so the pattern covers 1-based 5..9 and its centre is 1-based 7, which is
                    ' 0-based 6.
                    QRCode_Alignment_Small(TileSize, AlignmentLocations_Version(i - 1) - 1, AlignmentLocations_Version(j - 1) - 1, QRCode)
                End If
            Next
        Next
        ' Sets one fixed dark cell at 0-based (8, 4×Version+9). For version 1 that is (8, 13).
        QRCode_Draw_Tile(TileSize, 9, (4 * Version) + 10, QRCode)
    End Sub

    Private Sub QRCode_Draw_Tile(ByVal TileSize As Integer, ByVal XPosition As Integer, ByVal YPosition As Integer, ByRef QRCode(,) As Integer)
        ' Shifts the 1-based coordinates to 0-based indices. A coordinate outside 1..array length
        ' throws IndexOutOfRangeException.
        QRCode(XPosition - 1, YPosition - 1) = 1
    End Sub

    Private Sub QRCode_Clear_Tile(ByVal TileSize As Integer, ByVal XPosition As Integer, ByVal YPosition As Integer, ByRef QRCode(,) As Integer)
        QRCode(XPosition - 1, YPosition - 1) = -1
    End Sub

    ''' <summary>
    ''' Maps a cell to 1 for dark and 0 for light. Any other stored value, such as an unset cell,
    ''' gives -1.
    ''' </summary>
    Private Function QRCode_Check_Tile(ByVal TileSize As Integer, ByVal XPosition As Integer, ByVal YPosition As Integer, ByRef QRCode(,) As Integer) As Object
        Select Case QRCode(XPosition - 1, YPosition - 1)
            Case 1 : Return 1
            Case -1 : Return 0
        End Select
        Return -1
    End Function

    Private Sub QRCode_Draw_QRCode(ByVal TileSize As Integer, ByVal Size As Integer, ByRef QRCode(,) As Integer, ByVal RandSize As Integer, ByRef QRCode_Image As FastPixel)
        ' Filling the whole image with ColorClear first makes the margin outside the grid light.
        QRCode_Image.Clear(ColorClear)
        For x1 As Integer = 0 To Size - 1
            For y1 As Integer = 0 To Size - 1
                ' Each cell covers TileSize×TileSize pixels, shifted by RandSize cells on both
                ' axes. With TileSize 4 and RandSize 2, cell (0,0) covers pixels 8..11 in each
                ' direction.
                For x2 As Integer = (x1 * TileSize) To ((x1 * TileSize) + TileSize - 1)
                    For y2 As Integer = (y1 * TileSize) To ((y1 * TileSize) + TileSize - 1)
                        If QRCode(x1, y1) = 1 Then
                            QRCode_Image.SetPixel((x2 + (RandSize * TileSize)), (y2 + (RandSize * TileSize)), ColorDraw)
                        ElseIf QRCode(x1, y1) = -1 Then
                            QRCode_Image.SetPixel((x2 + (RandSize * TileSize)), (y2 + (RandSize * TileSize)), ColorClear)
                        Else
                            ' Cells that are neither 1 nor -1 are painted in ColorError, so unset
                            ' cells stand out in the image.
                            QRCode_Image.SetPixel((x2 + (RandSize * TileSize)), (y2 + (RandSize * TileSize)), ColorError)
                        End If
                    Next
                Next
            Next
        Next
    End Sub
End Module
