' Turns message text into UTF-8 bytes, clears the format and version tiles, lays a
' one-element-per-tile data array into the grid, then picks and applies one of eight masks. Every
' routine works on the same 1-based Integer grid through QRCode_Check_Tile, QRCode_Draw_Tile and
' QRCode_Clear_Tile, where a tile reading 1 is dark and -1 is still free. QRCode_Bytes_Draw writes
' only tiles that still read -1, so reserving comes before laying data. QRCode_Mask runs after the
' data is laid, scoring each mask on a copy with the four penalty functions and drawing only the
' winner on the caller's grid.
Partial Module QRCode_encode_functions

    ' Convert a string into a array of bytes with a UTF8 char encoding
    Private Function QRCode_String_to_binary(Text As String, Version As Integer) As Byte()
        ' Characters outside ASCII become two to four bytes each, so the array can be longer than
        ' Text; an empty string gives an empty array.
        Return System.Text.Encoding.UTF8.GetBytes(Text)
    End Function

    ' Mask the QRCode following mask rules and avoid the worst case for reading
    Private Function QRCode_Mask(Tilesize As Integer, Size As Integer, ByRef QRCode(,) As Integer, Optional ForceMask As Integer = -1) As Integer

        ' Penalty keeps one score per trial mask, indexed by mask number.
        Dim Penalty(8) As Integer, Best_Mask As Integer, Best_Penalty As Integer, Masked_QRCode(,) As Integer

        ' Declare best pattern and is penalty
        ReDim Masked_QRCode(Size, Size)
        ' The starting best is far above the scores the loop expects, so the first mask's total
        ' replaces it; mask 0 is kept if no total goes below it.
        Best_Penalty = 1000000
        Best_Mask = 0

        ' Any ForceMask of 0 or more skips scoring and is drawn directly; a value above 7 matches
        ' no case in QRCode_Mask_Draw, so the grid stays unmasked while that value is still
        ' returned.
        If ForceMask > -1 Then
            Best_Mask = ForceMask
        Else

            '  For the 8 mask patterns
            For I As Integer = 0 To 7

                ' copy the current data and apply the mask
                Masked_QRCode = QRCode.Clone
                ' Each trial masks a fresh clone of the unmasked grid; masking toggles tiles, so
                ' reusing the last trial's grid would stack two masks. Cloning an Integer array
                ' copies its values, so the caller's grid is changed only by the final draw.
                QRCode_Mask_Draw(Tilesize, Size, I, Masked_QRCode)

                ' Evaluation of the four penalty rules
                Penalty(I) = QRCode_Penalty_One(Tilesize, Size, Masked_QRCode)
                ' The four rule results add into one total, and the selection loop below prefers
                ' the lowest.
                Penalty(I) += QRCode_Penalty_Two(Tilesize, Size, Masked_QRCode)
                Penalty(I) += QRCode_Penalty_Three(Tilesize, Size, Masked_QRCode)
                Penalty(I) += QRCode_Penalty_Four(Tilesize, Size, Masked_QRCode)
            Next

            ' Best penalty with the less value is select
            For I As Integer = 0 To 7
                ' Strict less-than keeps the lowest mask number on a tie, e.g. a total of 120 for
                ' both mask 2 and mask 5 gives mask 2.
                If Penalty(I) < Best_Penalty Then
                    Best_Penalty = Penalty(I)
                    Best_Mask = I
                End If
            Next
        End If

        ' Draw the final mask
        QRCode_Mask_Draw(Tilesize, Size, Best_Mask, QRCode)

        ' return best mask in this qrcode
        Return Best_Mask
    End Function

    ' Apply the given mask pattern to the tiles of the QRCode
    Private Sub QRCode_Mask_Draw(Tilesize As Integer, Size As Integer, Mask As Integer, ByRef QRCode(,) As Integer)
        ' Every case walks all Size x Size tiles, using zero-based Row and Column in its formula
        ' and passing Row + 1 and Column + 1 to the 1-based tile helpers. Where the formula holds,
        ' a tile reading 1 is cleared and a tile with any other value is drawn.
        Select Case Mask

            Case 0
                For Row As Integer = 0 To Size - 1
                    For Column As Integer = 0 To Size - 1
                        ' Checkerboard: (0,0) and (0,2) toggle, (0,1) does not.
                        If (Row + Column) Mod 2 = 0 Then
                            If QRCode_Check_Tile(Tilesize, Row + 1, Column + 1, QRCode) = 1 Then
                                QRCode_Clear_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            Else
                                QRCode_Draw_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            End If
                        End If
                    Next
                Next

            Case 1
                For Row As Integer = 0 To Size - 1
                    For Column As Integer = 0 To Size - 1
                        ' Every other column, starting with column 0.
                        If Column Mod 2 = 0 Then
                            If QRCode_Check_Tile(Tilesize, Row + 1, Column + 1, QRCode) = 1 Then
                                QRCode_Clear_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            Else
                                QRCode_Draw_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            End If
                        End If
                    Next
                Next

            Case 2
                For Row As Integer = 0 To Size - 1
                    For Column As Integer = 0 To Size - 1
                        ' Every third row: rows 0, 3, 6 and so on.
                        If Row Mod 3 = 0 Then
                            If QRCode_Check_Tile(Tilesize, Row + 1, Column + 1, QRCode) = 1 Then
                                QRCode_Clear_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            Else
                                QRCode_Draw_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            End If
                        End If
                    Next
                Next

            Case 3
                For Row As Integer = 0 To Size - 1
                    For Column As Integer = 0 To Size - 1
                        ' Diagonals where Row + Column is 0, 3, 6 and so on, e.g. (1,2) toggles
                        ' and (1,1) does not.
                        If (Row + Column) Mod 3 = 0 Then
                            If QRCode_Check_Tile(Tilesize, Row + 1, Column + 1, QRCode) = 1 Then
                                QRCode_Clear_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            Else
                                QRCode_Draw_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            End If
                        End If
                    Next
                Next

            Case 4
                For Row As Integer = 0 To Size - 1
                    For Column As Integer = 0 To Size - 1
                        ' Blocks three rows high and two columns wide alternate: rows 0 to 2 with
                        ' columns 0 and 1 give 0 and toggle, columns 2 and 3 give 1 and do not,
                        ' and row 3 with column 0 gives 1 and does not.
                        If ((Column \ 2) + (Row \ 3)) Mod 2 = 0 Then
                            If QRCode_Check_Tile(Tilesize, Row + 1, Column + 1, QRCode) = 1 Then
                                QRCode_Clear_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            Else
                                QRCode_Draw_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            End If
                        End If
                    Next
                Next

            Case 5
                For Row As Integer = 0 To Size - 1
                    For Column As Integer = 0 To Size - 1
                        ' Holds only when Row * Column is a multiple of 6: every tile of row 0 and
                        ' column 0, plus tiles such as (2,3) or (3,4).
                        If (Row * Column) Mod 2 + (Row * Column) Mod 3 = 0 Then
                            If QRCode_Check_Tile(Tilesize, Row + 1, Column + 1, QRCode) = 1 Then
                                QRCode_Clear_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            Else
                                QRCode_Draw_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            End If
                        End If
                    Next
                Next

            Case 6
                For Row As Integer = 0 To Size - 1
                    For Column As Integer = 0 To Size - 1
                        ' E.g. (1,1) gives 1 + 1 = 2, even, so it toggles; (1,2) gives 0 + 2 = 2
                        ' and toggles; (1,3) gives 1 + 0 = 1 and does not.
                        If (((Row * Column) Mod 2) + ((Row * Column) Mod 3)) Mod 2 = 0 Then
                            If QRCode_Check_Tile(Tilesize, Row + 1, Column + 1, QRCode) = 1 Then
                                QRCode_Clear_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            Else
                                QRCode_Draw_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            End If
                        End If
                    Next
                Next

            Case 7
                For Row As Integer = 0 To Size - 1
                    For Column As Integer = 0 To Size - 1
                        ' E.g. (0,0) toggles; (1,1) gives 0 + 1 = 1 and does not; (1,3) gives 0 +
                        ' 0 = 0 and toggles.
                        If (((Row + Column) Mod 2) + ((Row * Column) Mod 3)) Mod 2 = 0 Then
                            If QRCode_Check_Tile(Tilesize, Row + 1, Column + 1, QRCode) = 1 Then
                                QRCode_Clear_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            Else
                                QRCode_Draw_Tile(Tilesize, Row + 1, Column + 1, QRCode)
                            End If
                        End If
                    Next
                Next

        End Select
    End Sub

    ' Check five or more same-colour tiles in a row (or column)
    Private Function QRCode_Penalty_One(Tilesize As Integer, Size As Integer, ByRef QRCode(,) As Integer) As Integer
        Dim Current_Color As Integer, Before_Color As Integer, Series_Num As Integer, Result As Integer

        '  Search for same colour tiles in a row
        Before_Color = 0
        Current_Color = 0
        Series_Num = 0
        Result = 0

        ' Each run of n equal tiles with n of five or more adds n - 2, so 5 adds 3 and 7 adds 5;
        ' all rows are scanned first, then all columns.
        For Row As Integer = 1 To Size
            For Column As Integer = 1 To Size
                ' Check Same color
                Current_Color = QRCode_Check_Tile(Tilesize, Row, Column, QRCode)
                ' A colour change closes the run before it, which is scored only if it reached
                ' five, and the new tile starts a run of 1. E.g. 1,1,1,1,1,1,0 closes a run of six
                ' when the 0 arrives and adds 4.
                If Current_Color <> Before_Color Then
                    Before_Color = Current_Color
                    If Series_Num > 4 Then
                        Result += Series_Num - 2
                    End If
                    Series_Num = 1
                Else
                    Series_Num += 1
                End If
            Next
            ' A run that reaches the end of the line is never closed by a colour change, so it is
            ' scored here; without this check, seven dark tiles at the end of a row would add
            ' nothing.
            If Series_Num > 4 Then
                Result += Series_Num - 2
            End If
            ' The next line's first tile starts a new run, whatever its colour.
            Series_Num = 0
        Next

        ' Search for same colour tiles in a column
        For Column As Integer = 1 To Size
            ' Before_Color still holds the last tile of the row scan, but Series_Num is 0, so the
            ' first tile of each column counts as 1 whether or not its colour matches.
            For Row As Integer = 1 To Size
                ' Check Same color
                Current_Color = QRCode_Check_Tile(Tilesize, Row, Column, QRCode)
                If Current_Color <> Before_Color Then
                    Before_Color = Current_Color
                    If Series_Num > 4 Then
                        Result += Series_Num - 2
                    End If
                    Series_Num = 1
                Else
                    Series_Num += 1
                End If
            Next
            If Series_Num > 4 Then
                Result += Series_Num - 2
            End If
            Series_Num = 0
        Next

        ' Return the penalty for PenaltyOne
        Return Result
    End Function

    ' Look for 'blocks' of same color tiles of the same color (2 x 2 )
    Private Function QRCode_Penalty_Two(Tilesize As Integer, Size As Integer, ByRef QRCode(,) As Integer) As Integer
        Dim Current_Color As Integer, Result As Integer
        Current_Color = 0
        Result = 0

        ' Every 2 x 2 block of one colour adds 3, and blocks overlap, so a 3 x 3 square of one
        ' colour holds four blocks and adds 12. The loops stop at Size - 1 because each block
        ' reaches Row + 1 and Column + 1.
        For Row As Integer = 1 To Size - 1
            For Column As Integer = 1 To Size - 1
                Current_Color = QRCode_Check_Tile(Tilesize, Row, Column, QRCode)
                If Current_Color = QRCode_Check_Tile(Tilesize, Row + 1, Column, QRCode) And Current_Color = QRCode_Check_Tile(Tilesize, Row + 1, Column + 1, QRCode) And Current_Color = QRCode_Check_Tile(Tilesize, Row, Column + 1, QRCode) Then
                    Result += 3
                End If
            Next
        Next

        Return Result
    End Function

    ' Look for 1 : 1 : 3 : 1 : 1 ratio (dark : light : dark : light : dark) with 4 tiles quite zone on either side
    Private Function QRCode_Penalty_Three(Tilesize As Integer, Size As Integer, ByRef QRCode(,) As Integer) As Integer
        Dim Result As Integer
        Result = 0

        ' Each line is searched to its end: a vertical pattern starts at Row Size - 10 at the
        ' latest and a horizontal one at Column Size - 10, so that its 11 tiles stay in the grid.
        For Row As Integer = 1 To Size
            ' The first two checks look for 1,0,1,1,1,0,1 followed by four light tiles, and the
            ' last two for the same pattern reversed, with the four light tiles first. AndAlso
            ' tests the bound before any tile is read, so Row + 10 or Column + 10 never goes past
            ' Size.
            For Column As Integer = 1 To Size
                '  Vertical 
                If Row <= Size - 10 AndAlso ((QRCode_Check_Tile(Tilesize, Row, Column, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row + 1, Column, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row + 2, Column, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row + 3, Column, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row + 4, Column, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row + 5, Column, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row + 6, Column, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row + 7, Column, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row + 8, Column, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row + 9, Column, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row + 10, Column, QRCode) = 0)) Then
                    Result += 40
                End If
                ' The same 11 tiles read along the row instead of down the column; one start tile
                ' can match in both directions and is then counted twice.
                If Column <= Size - 10 AndAlso ((QRCode_Check_Tile(Tilesize, Row, Column, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 1, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 2, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 3, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 4, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 5, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 6, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 7, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 8, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 9, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 10, QRCode) = 0)) Then
                    Result += 40
                End If
                ' Vertical 4 tiles with ligth tile and three tile with dark tile
                If Row <= Size - 10 AndAlso ((QRCode_Check_Tile(Tilesize, Row, Column, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row + 1, Column, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row + 2, Column, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row + 3, Column, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row + 4, Column, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row + 5, Column, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row + 6, Column, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row + 7, Column, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row + 8, Column, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row + 9, Column, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row + 10, Column, QRCode) = 1)) Then
                    Result += 40
                End If
                ' Horizontal 4 tiles with ligth tile and three tile with dark tile
                If Column <= Size - 10 AndAlso ((QRCode_Check_Tile(Tilesize, Row, Column, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 1, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 2, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 3, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 4, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 5, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 6, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 7, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 8, QRCode) = 1) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 9, QRCode) = 0) And _
                   (QRCode_Check_Tile(Tilesize, Row, Column + 10, QRCode) = 1)) Then
                    Result += 40
                End If
            Next
        Next

        ' The total is 40 per match, e.g. one vertical and one horizontal match give 80.
        Return Result
    End Function

    ' Measure the color dark proportion (should be approximately 50%). 
    ' More distant from 50%, worse is the QRCode for reading. Penalty increases in 10 in 10, each 5% more distant.
    Private Function QRCode_Penalty_Four(Tilesize As Integer, Size As Integer, ByRef QRCode(,) As Integer) As Integer
        Dim Proportion As Integer, Darkness As Integer, Result As Integer
        Dim Previous_Multiple_Five As Integer, Next_Multiple_Five As Integer

        Proportion = 0
        Darkness = 0
        Previous_Multiple_Five = 0
        Next_Multiple_Five = 0
        Result = 0

        For Row As Integer = 1 To Size
            For Column As Integer = 1 To Size
                If QRCode_Check_Tile(Tilesize, Row, Column, QRCode) = 1 Then
                    Darkness += 1
                End If
            Next
        Next
        ' The / operator divides as Double, and CInt rounds to the nearest whole percent, sending
        ' halves to the even number; e.g. 220 dark tiles out of 441 is 49.89 and gives 50.
        Proportion = CInt(Darkness / (Size * Size) * 100)

        ' Search for next and previous multiple of 5
        Previous_Multiple_Five = CInt(Math.Abs(Proportion - (Proportion Mod 5) - 50) / 5)
        ' Previous is the multiple of 5 at or below Proportion and Next is the one strictly above,
        ' each turned into its distance from 50 in steps of 5. E.g. 43 gives 40 and 45, distances
        ' 2 and 1, and 50 itself gives 50 and 55, distances 0 and 1.
        Next_Multiple_Five = CInt(Math.Abs(Proportion + (5 - (Proportion Mod 5)) - 50) / 5)

        ' Penalty in the nearst side from 50% of proportion
        If Previous_Multiple_Five > Next_Multiple_Five Then
            ' The nearer distance sets the penalty: 43 returns 10, 50 returns 0, and 62 (60 and
            ' 65, distances 2 and 3) returns 20.
            Return Next_Multiple_Five * 10
        Else
            Return Previous_Multiple_Five * 10
        End If

    End Function


    '  Draw the message in the Code
    Private Sub QRCode_Bytes_Draw(Tilesize As Integer, Data As Byte(), Size As Integer, ByRef QRCode(,) As Integer)
        ' Data holds one element per tile, where 1 draws and any other value clears, and
        ' Current_Byte counts the elements used. Each tile still reading -1 takes one element, so
        ' Data needs at least that many or indexing throws IndexOutOfRangeException.
        Dim Current_Byte As Integer, Actual_Row As Integer, ActualColum As Integer
        Current_Byte = 0

        ' Each pass fills two pairs of lines: Actual_Row and Actual_Row - 1 with the column going
        ' from Size down to 1, then the pair two lower going from 1 up to Size. The body also
        ' subtracts 2, so the next pass starts four lower. For Size 21 the pairs are (21,20),
        ' (19,18), (17,16), (15,14), (13,12), (11,10), (9,8), (6,5), (4,3) and (2,1), alternating
        ' direction.
        For Actual_Row = Size To 1 Step -2
            ' Row index 7 is never filled: a pair that would start at 7 starts at 6 and covers 6
            ' and 5. Both halves of the pass check for this, because which half lands on 7 depends
            ' on Size.
            If Actual_Row = 7 Then Actual_Row = 6
            For ActualColum = Size To 1 Step -1
                ' Draw 2 colum per step
                If QRCode_Check_Tile(Tilesize, Actual_Row, ActualColum, QRCode) = -1 Then
                    If Data(Current_Byte) = 1 Then
                        QRCode_Draw_Tile(Tilesize, Actual_Row, ActualColum, QRCode)
                    Else
                        QRCode_Clear_Tile(Tilesize, Actual_Row, ActualColum, QRCode)
                    End If
                    Current_Byte += 1
                End If
                ' The second line of a pair is skipped when it would be index 0, since tiles run
                ' from 1.
                If Actual_Row - 1 > 0 AndAlso QRCode_Check_Tile(Tilesize, Actual_Row - 1, ActualColum, QRCode) = -1 Then
                    If Data(Current_Byte) = 1 Then
                        QRCode_Draw_Tile(Tilesize, Actual_Row - 1, ActualColum, QRCode)
                    Else
                        QRCode_Clear_Tile(Tilesize, Actual_Row - 1, ActualColum, QRCode)
                    End If
                    Current_Byte += 1
                End If
            Next

            Actual_Row -= 2
            If Actual_Row = 7 Then Actual_Row = 6
            ' The second half is skipped once the first half has used up the last lines, e.g.
            ' after the pair (2,1) Actual_Row drops to 0.
            If Actual_Row > 0 Then
                For ActualColum = 1 To Size
                    If QRCode_Check_Tile(Tilesize, Actual_Row, ActualColum, QRCode) = -1 Then
                        If Data(Current_Byte) = 1 Then
                            QRCode_Draw_Tile(Tilesize, Actual_Row, ActualColum, QRCode)
                        Else
                            QRCode_Clear_Tile(Tilesize, Actual_Row, ActualColum, QRCode)
                        End If
                        Current_Byte += 1
                    End If
                    If Actual_Row - 1 > 0 AndAlso QRCode_Check_Tile(Tilesize, Actual_Row - 1, ActualColum, QRCode) = -1 Then
                        If Data(Current_Byte) = 1 Then
                            QRCode_Draw_Tile(Tilesize, Actual_Row - 1, ActualColum, QRCode)
                        Else
                            QRCode_Clear_Tile(Tilesize, Actual_Row - 1, ActualColum, QRCode)
                        End If
                        Current_Byte += 1
                    End If
                Next
            End If

        Next
    End Sub

    '  Reserve the QRCode information tiles
    Private Sub QRCode_Reserve_Information(TileSize As Integer, Version As Integer, Size As Integer, ByRef QRCode(,) As Integer)
        ' Reserve format information tiles
        For i = 1 To 6
            ' With the three single tiles below, this clears 15 tiles around (9,9): indices 1 to 6
            ' on each arm, then (8,9), (9,9) and (9,8), leaving out index 7 on both arms.
            QRCode_Clear_Tile(TileSize, i, 9, QRCode)
            QRCode_Clear_Tile(TileSize, 9, i, QRCode)
        Next
        QRCode_Clear_Tile(TileSize, 8, 9, QRCode)
        QRCode_Clear_Tile(TileSize, 9, 9, QRCode)
        QRCode_Clear_Tile(TileSize, 9, 8, QRCode)

        ' QRCode_Clear version information in the up/right corner
        For i = 0 To 6
            ' The far copy is also 15 tiles: Size down to Size - 6 on both arms, seven each, plus
            ' (Size - 7, 9). For Size 21 that covers 21 to 14 on one arm and 21 to 15 on the
            ' other.
            QRCode_Clear_Tile(TileSize, Size - i, 9, QRCode)
            QRCode_Clear_Tile(TileSize, 9, Size - i, QRCode)
        Next
        QRCode_Clear_Tile(TileSize, Size - 7, 9, QRCode)

        If Version > 6 Then    ' versions up to 6 don´t have version information
            ' A 6 x 3 block is cleared in each far corner, 18 tiles each, pairing indices 1 to 6
            ' with Size - 8 down to Size - 10, e.g. 37, 36 and 35 when Size is 45.
            For Vrow = 1 To 6
                For Vcolumn = 0 To 2
                    QRCode_Clear_Tile(TileSize, Vrow, Size - 8 - Vcolumn, QRCode)
                    QRCode_Clear_Tile(TileSize, Size - 8 - Vcolumn, Vrow, QRCode)
                Next
            Next
        End If


    End Sub

End Module
