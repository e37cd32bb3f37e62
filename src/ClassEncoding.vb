' Guesses the text encoding of a byte array. DetectEncodingFromBOM reads only a leading byte-order
' mark. GetCode works on content with no mark: it screens for control bytes that mean UTF-16 or
' binary, then for pure 7-bit ASCII, then for ISO-2022-JP escape sequences, and finally scores
' Shift_JIS, EUC-JP and UTF-8 byte patterns and returns the strict winner. Both return Nothing
' when they cannot decide, and neither keeps state between calls.
Imports System.Text

Public Class ClassEncoding

    ''' <summary>
    ''' Checks the marks from shortest to longest and returns on the first fit, or Nothing when the
    ''' array is too short for the next check. FF FE starts both the UTF-16 LE and UTF-32 LE marks,
    ''' so two following zero bytes decide: FF FE 00 00 gives UTF-32 LE and FF FE 41 00 gives UTF-16
    ''' LE. Each returned encoding is built to emit a byte-order mark.
    ''' </summary>
    Public Shared Function DetectEncodingFromBOM(ByVal bytes As Byte()) As Encoding
        If bytes.Length < 2 Then
            Return Nothing
        End If
        If bytes(0) = &HFE AndAlso bytes(1) = &HFF Then
            Return New UnicodeEncoding(True, True)
        End If
        If bytes(0) = &HFF AndAlso bytes(1) = &HFE Then
            If 4 <= bytes.Length AndAlso _
                bytes(2) = 0 AndAlso bytes(3) = 0 Then
                Return New UTF32Encoding(False, True)
            End If
            Return New UnicodeEncoding(False, True)
        End If
        If bytes.Length < 3 Then
            Return Nothing
        End If
        If bytes(0) = &HEF AndAlso bytes(1) = &HBB AndAlso bytes(2) = &HBF Then
            Return New UTF8Encoding(True, True)
        End If
        If bytes.Length < 4 Then
            Return Nothing
        End If
        If bytes(0) = 0 AndAlso bytes(1) = 0 AndAlso _
            bytes(2) = &HFE AndAlso bytes(3) = &HFF Then
            Return New UTF32Encoding(True, True)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The checks run from most to least specific, and the first hit returns. An empty array passes
    ''' every scan untouched and comes back as ASCII.
    ''' </summary>
    Public Shared Function GetCode(ByVal bytes As Byte()) As Encoding

        Dim n As Integer = bytes.Length

        'バイト型配列からデータを1バイトずつ読み込む
        Dim b1, b2, b3, b4 As Byte

        'Unicodeバイナリ
        Dim flagUnicodeBi As Boolean = False
        For i As Integer = 0 To n - 1
            b1 = bytes(i)
            ' Any byte 0-6, DEL or FF marks the data as binary. Only a 00 followed by a byte up to
            ' 7F is taken as UTF-16 instead: big-endian when the 00 is at an even offset, as in
            ' 00 3C for "<", little-endian when it is at an odd one, as in 3C 00.
            If b1 <= 6 OrElse b1 = &H7F OrElse b1 = 255 Then
                flagUnicodeBi = True
                'UCS-2BE (or BOMなしUCS-2LE) (or ...LE)
                If b1 = &H0 AndAlso i < n - 1 AndAlso bytes(i + 1) <= &H7F Then
                    Return If(i Mod 2 = 0, Encoding.BigEndianUnicode, Encoding.Unicode)
                End If
            End If
        Next i
        ' A control byte seen without a matching UTF-16 pair marks the data as binary, so no text
        ' encoding is returned.
        If flagUnicodeBi = True Then
            Return Nothing
        End If

        Dim flagBit8 As Boolean = True
        For i As Integer = 0 To n - 1
            b1 = bytes(i)
            ' ESC (27) is excluded so that text holding ISO-2022-JP escapes goes on to the check
            ' below instead of being taken as ASCII.
            If b1 = 27 OrElse 128 <= b1 Then
                flagBit8 = False
                Exit For
            End If
        Next i
        If flagBit8 = True Then
            'ASCII
            Return Encoding.ASCII
        End If

        'ISO-2022-JP
        For i As Integer = 0 To n - 3
            b1 = bytes(i)
            b2 = bytes(i + 1)
            b3 = bytes(i + 2)
            ' Every recognised escape sequence maps to code page 50220. The loop stops three bytes
            ' before the end, and the four- and six-byte sequences first test i < n - 3 and i < n
            ' - 5 so that bytes(i + 3) and bytes(i + 5) stay in range.
            If b1 = 27 Then
                If b2 = 36 AndAlso b3 = 64 Then '\033$@
                    Return Encoding.GetEncoding(50220)
                End If
                If b2 = 36 AndAlso b3 = 66 Then '\033$B
                    Return Encoding.GetEncoding(50220)
                End If
                If b2 = 40 Then '  \033(
                    If b3 = 66 OrElse b3 = 74 Then
                        Return Encoding.GetEncoding(50220)
                    End If
                End If
                If b2 = 40 AndAlso b3 = 73 Then '\033(I
                    Return Encoding.GetEncoding(50220)
                End If
                If i < n - 3 Then
                    b4 = bytes(i + 3)
                    If b2 = 36 AndAlso b3 = 40 AndAlso b4 = 68 Then ' JIS X 0212
                        Return Encoding.GetEncoding(50220) '\033$(D
                    End If
                    If i < n - 5 AndAlso b2 = &H26 AndAlso b3 = &H40 AndAlso _
                        b4 = &H1B AndAlso bytes(i + 4) = &H24 AndAlso bytes(i + 5) = &H42 Then
                        Return Encoding.GetEncoding(50220) '# JIS X 0208 1978
                    End If
                End If
            End If
        Next

        ' Each counter adds the length of every byte pair or triple that fits its encoding's lead
        ' and trail ranges, then skips those bytes. Example: 82 A0 scores Shift_JIS 2, EUC-JP 0
        ' and UTF-8 0, giving code page 932. E3 81 82 scores Shift_JIS 2 (for E3 81), EUC-JP 0 and
        ' UTF-8 3, giving UTF-8.
        Dim judgeSJIS As Integer = 0
        Dim judgeEUC As Integer = 0
        Dim judgeUTF8 As Integer = 0

        '特徴的なbit列の出現数を調べる
        'Shift_JIS第一バイト : [81-9f] [e0-fc]
        'Shift_JIS第二バイト : [40-7e] [80-fc]
        For i As Integer = 0 To n - 2
            b1 = bytes(i)
            b2 = bytes(i + 1)
            If (129 <= b1 AndAlso b1 <= 159) _
                OrElse (224 <= b1 AndAlso b1 <= 252) Then
                If (64 <= b2 AndAlso b2 <= 126) _
                    OrElse (128 <= b2 AndAlso b2 <= 252) Then
                    judgeSJIS += 2
                    ' Changing i inside the For skips the trail byte, and Next then moves past it.
                    i += 1
                End If
            End If
        Next

        'EUC-JP : [a1-fe][a1-fe] ・ [8e][a1-df] ・ [8f][a1-fe][a1-fe]
        For i As Integer = 0 To n - 2
            b1 = bytes(i)
            b2 = bytes(i + 1)
            If (161 <= b1 AndAlso b1 <= 254 AndAlso 161 <= b2 AndAlso b2 <= 254) _
                OrElse (b1 = &H8E AndAlso 161 <= b2 AndAlso b2 <= 223) Then
                judgeEUC += 2
                i += 1
            ElseIf i < n - 2 Then
                b3 = bytes(i + 2)
                If b1 = &H8F AndAlso 161 <= b2 AndAlso b2 <= 254 _
                    AndAlso 161 <= b3 AndAlso b3 <= 254 Then
                    judgeEUC += 3
                    i += 2
                End If
            End If
        Next

        'UTF-8 : [C0-DF][80-BF],[E0-EF][80-BF][80-BF]
        For i As Integer = 0 To n - 2
            b1 = bytes(i)
            b2 = bytes(i + 1)
            If (192 <= b1 AndAlso b1 <= 223) AndAlso (128 <= b2 AndAlso b2 <= 191) Then
                judgeUTF8 += 2
                i += 1
            ElseIf i < n - 2 Then
                b3 = bytes(i + 2)
                If (224 <= b1 AndAlso b1 <= 239) AndAlso (128 <= b2 AndAlso b2 <= 191) _
                    AndAlso (128 <= b3 AndAlso b3 <= 191) Then
                    judgeUTF8 += 3
                    i += 2
                End If
            End If
        Next

        ' Only a strict winner is returned. A tie for the top score, such as all three at 0, falls
        ' through to Nothing.
        If judgeEUC > judgeSJIS AndAlso judgeEUC > judgeUTF8 Then
            'EUC-JP
            Return Encoding.GetEncoding(51932)
        End If
        If judgeSJIS > judgeEUC AndAlso judgeSJIS > judgeUTF8 Then
            'Shift_JIS//Windows-932
            Return Encoding.GetEncoding(932)
        End If
        If judgeUTF8 > judgeEUC AndAlso judgeUTF8 > judgeSJIS Then
            'UTF-8
            Return Encoding.UTF8
        End If

        Return Nothing

    End Function


End Class
