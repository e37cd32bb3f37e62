''' <summary>
''' Checks one attribute value of one tag against a rule taken from the shared csTagList table,
''' adding Japanese messages to listErrMessage and setting flags instead of throwing. The caller
''' fills strTagName, strAttributeName and strContents, then calls FuncCheckAll. FuncCheckAll first
''' runs FuncSetCs, which finds the rule, stores it in cs and sets flagRequired. Only when
''' flagRequired is True does it run FuncCheckType, which picks a check by cs.intType; most of those
''' checks end in FuncCheckLength. The character checks tell single-byte text from double-byte text
''' by comparing the character count with the Shift_JIS (code page 932) byte count.
''' </summary>
Public Class ClassSetAttributeAndContent

    Public strAttributeName As String = "" ' variable name
    Public strTagName As String = "" ' tag name
    Public strContents As String = "" ' value string
    ''' <summary>
    ''' Set by FuncSetCs. Every check method returns True at once while this is False, so an unknown
    ''' tag or attribute is never validated.
    ''' </summary>
    Public flagRequired As Boolean = False ' this property is True when tag and attribute are existed in the system.
    ''' <summary>
    ''' Holds the rule found by FuncSetCs. It is only replaced when a lookup succeeds, so it keeps
    ''' its previous value otherwise.
    ''' </summary>
    Dim cs As New ClassTagElementsType ' in the system, variable property
    ''' <summary>
    ''' Messages pile up across calls, and nothing in this class clears them.
    ''' </summary>
    Public listErrMessage As New List(Of String)
    Public flagContentsError As Boolean = False
    Public flagDoubleRegister As Boolean = False
    Public flagReplace As Boolean = False

    

#Region "Attribute name and content set"

    Public Function FuncSetCs() As Boolean


        ' The tag lookup is an exact key match, so a tag whose case differs is treated as not in
        ' the system.
        If csTagList.hashTag.ContainsKey(strTagName) Then

            If csTagList.hashTag(strTagName).hashTag.ContainsKey(strAttributeName) Then
                cs = CType(csTagList.hashTag(strTagName).hashTag(strAttributeName), ClassTagElementsType) ' set property of this attribute
                flagRequired = True
            Else
                ' Key is not existed. Check the key of non-sensitive
                Dim e As IDictionaryEnumerator = CType(csTagList.hashTag(strTagName), ClassTagIncludeElements).hashTag.GetEnumerator()
                ' When there is no exact match, the attributes are scanned comparing lowercased
                ' names, and the first match wins.
                Do While e.MoveNext
                    Dim elem As DictionaryEntry = e.Current
                    If elem.Value.strElementName.ToLower = strAttributeName.ToLower Then
                        cs = CType(elem.Value, ClassTagElementsType)
                        Exit Do
                    End If
                Loop
                ' If the scan found nothing, cs still holds its earlier value, so this flag comes
                ' from that object. When the flag is True, a match that differs only in case
                ' counts as not required, and no checks run.
                If cs.flagUpLowDifference Then
                    flagRequired = False
                Else
                    flagRequired = True
                End If
            End If
        Else
            flagRequired = False
        End If

        ' Always True. The real results are left in cs and flagRequired.
        Return True
    End Function

    Public Function FuncCheckAll() As Boolean
        ' Must run before any check, because every check reads cs and flagRequired.
        FuncSetCs()

        If Not flagRequired Then
            Return True
        End If

        FuncCheckType()
        Return True
    End Function

    Public Function FuncCheckType() As Boolean

        If Not flagRequired Then
            Return True
        End If

        ' Type 0 (plain string) gets only the length check.
        Select Case cs.intType
            ' 0:string 1:numeric 2:alphabet 3:uppercase alphabet
            ' 4:lowercase alphabet 5:zenkaku moji retsu  6: regular expression
            Case 0 : FuncCheckLength() : Return True
        End Select

        ' check the contents
        Select Case cs.intType
            Case 1 : '  numeric
                '   check the length
                Dim l1 As Long
                ' For numeric values, intMaxLength and intMinLength bound the number itself, not
                ' its length. With a maximum of 100, "150" parses to 150 and is reported as too
                ' large. This branch does not call FuncCheckLength.
                If Long.TryParse(strContents, l1) Then
                    If l1 > cs.intMaxLength Then
                        listErrMessage.Add("  タグ名「" + strTagName + "」の属性「" + strAttributeName + "」の設定値が" + cs.intMaxLength.ToString + "より大きいです")
                        flagContentsError = True
                        Return False
                    ElseIf l1 < cs.intMinLength Then
                        listErrMessage.Add("  タグ名「" + strTagName + "」の属性「" + strAttributeName + "」の設定値が" + cs.intMinLength.ToString + "より小さいです")
                        flagContentsError = True
                        Return False
                    End If
                Else
                    listErrMessage.Add("  タグ名「" + strTagName + "」の属性「" + strAttributeName + "」の設定値が数値ではありません")
                    flagContentsError = True
                End If
            Case 2 ' ALPHABET
                If Not IsAlphabet(strContents) Then
                    listErrMessage.Add("  タグ名「" + strTagName + "」の属性「" + strAttributeName + "」の設定値はアルファベットではありません")
                    flagContentsError = True
                    Return False
                Else
                    FuncCheckLength()
                End If
            Case 3
                If Not IsUppercaseAlphabet(strContents) Then
                    listErrMessage.Add("  タグ名「" + strTagName + "」の属性「" + strAttributeName + "」の設定値はアルファベット大文字ではありません")
                    flagContentsError = True
                    Return False
                Else
                    FuncCheckLength()
                End If
            Case 4
                If Not IsLowercaseAlphabet(strContents) Then
                    listErrMessage.Add("  タグ名「" + strTagName + "」の属性「" + strAttributeName + "」の設定値はアルファベット小文字ではありません")
                    flagContentsError = True
                    Return False
                Else
                    FuncCheckLength()
                End If
            Case 5
                If Not FuncCheckZENKAKU(strContents) Then
                    listErrMessage.Add("  タグ名「" + strTagName + "」の属性「" + strAttributeName + "」の設定値は全角文字列ではありません")
                    flagContentsError = True
                    Return False
                Else
                    FuncCheckLength()
                End If
            ' The regex match check has no length check after it. If FuncCheckPattern throws, it
            ' adds its own error message, and this message is added as well.
            Case 6
                If Not FuncCheckPattern(strContents) Then
                    listErrMessage.Add("  タグ名「" + strTagName + "」の属性「" + strAttributeName + "」の正規表現の検索で一致しません")
                    flagContentsError = True
                    Return False
                End If
            Case 7
                ' strContents is passed ByRef, so after this call the field holds the replaced
                ' text.
                If Not FuncCheckAndReplace(strContents) Then
                    flagContentsError = True
                    Return False
                End If
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Nothing and the empty string both pass. CR, LF and tab are removed first. Each remaining
    ''' character must be a letter at or below 0x7F, and the Shift_JIS byte count must equal the
    ''' character count. For example, "Abc" has 3 characters and 3 bytes, so it returns True.
    ''' </summary>
    Public Function IsAlphabet(target As String) As Boolean

        If target Is Nothing Then
            Return True
        End If
        target = target.Replace(vbCrLf, "")
        target = target.Replace(vbCr, "")
        target = target.Replace(vbLf, "")
        target = target.Replace(vbTab, "")

        Dim intTmp As Integer
        For intTmp = 0 To target.Length - 1
            If Not Char.IsLetter(target(intTmp)) OrElse AscW(target(intTmp)) > &H7F Then
                Return False
            End If
        Next
        Dim len0 As Long = Len(target)
        Dim len1 As Long
        len1 = System.Text.Encoding.GetEncoding(932).GetByteCount(target)
        If len0 = len1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same test as IsAlphabet, plus a second pass that rejects any lowercase letter. "ABC" returns
    ''' True, while "ABc" returns False at the Char.IsLower test.
    ''' </summary>
    Public Function IsUppercaseAlphabet(target As String) As Boolean
        ' アルファベットであり、しかも大文字であるか。
        ' 空白は不可。
        If target Is Nothing Then
            Return True
        End If
        target = target.Replace(vbCrLf, "")
        target = target.Replace(vbCr, "")
        target = target.Replace(vbLf, "")
        target = target.Replace(vbTab, "")
        Dim intTmp As Integer
        For intTmp = 0 To target.Length - 1
            If Not Char.IsLetter(target(intTmp)) OrElse AscW(target(intTmp)) > &H7F Then
                Return False
            End If
        Next
        Dim len0 As Long = Len(target)
        Dim len1 As Long
        len1 = System.Text.Encoding.GetEncoding(932).GetByteCount(target)
        If len0 <> len1 Then
            '  半角、全角混じり
            Return False
        End If
        For intTmp = 0 To target.Length - 1
            If Char.IsLower(target(intTmp)) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Mirrors IsUppercaseAlphabet but rejects uppercase letters. "abc" passes and "aBc" fails.
    ''' </summary>
    Public Function IsLowercaseAlphabet(target As String) As Boolean
        ' アルファベットであり、しかも小文字であるか。
        If target Is Nothing Then
            Return True
        End If
        target = target.Replace(vbCrLf, "")
        target = target.Replace(vbCr, "")
        target = target.Replace(vbLf, "")
        target = target.Replace(vbTab, "")
        Dim intTmp As Integer
        For intTmp = 0 To target.Length - 1
            If Not Char.IsLetter(target(intTmp)) OrElse AscW(target(intTmp)) > &H7F Then
                Return False
            End If
        Next
        Dim len0 As Long = Len(target)
        Dim len1 As Long
        len1 = System.Text.Encoding.GetEncoding(932).GetByteCount(target)
        If len0 <> len1 Then
            Return False
        End If

        For intTmp = 0 To target.Length - 1
            If Char.IsUpper(target(intTmp)) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' After CR, LF and tab are removed, every character must encode to exactly two Shift_JIS
    ''' bytes. "あい" is 2 characters and 4 bytes, so it passes. "あa" is 2 characters and 3 bytes, so
    ''' it fails. Nothing and empty strings pass.
    ''' </summary>
    Public Function FuncCheckZENKAKU(value As String) As Boolean
        Dim l0 As Long
        Dim l1 As Long
        If value Is Nothing Then
            Return True
        End If
        If String.IsNullOrEmpty(value) Then
            Return True
        End If
        value = value.Replace(vbCrLf, "")
        value = value.Replace(vbCr, "")
        value = value.Replace(vbLf, "")
        value = value.Replace(vbTab, "")
        l0 = Len(value)
        l1 = System.Text.Encoding.GetEncoding(932).GetByteCount(value)
        If l0 * 2 = l1 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function FuncCheckPattern(value As String) As Boolean
        ' mach pattern in the value

        Dim flagHit As Boolean
        Try
            ' The pattern and options come from the rule in cs. Any exception, such as an invalid
            ' pattern, is recorded with its message and treated as a mismatch.
            flagHit = System.Text.RegularExpressions.Regex.IsMatch(value, cs.strMatch, cs.regexOptions)
        Catch ex As Exception
            listErrMessage.Add("  タグ名「" + strTagName + "」の属性「" + strAttributeName + "」の正規表現の検索でエラーが出ました　エラーメッセージ：" + ex.Message)
            Return False
        End Try
        ' flagHit is True ==> matched
        If flagHit Then
            Return True
        Else
            '   flagHit is False ==> not matched
            Return False
        End If

    End Function

    ''' <summary>
    ''' value is ByRef, so the caller's string is replaced in place.
    ''' </summary>
    Public Function FuncCheckAndReplace(ByRef value As String) As Boolean
        Dim strSave As String = value
        Try
            value = System.Text.RegularExpressions.Regex.Replace(value, cs.strMatch, cs.strReplace, cs.regexOptions)
        Catch ex As Exception
            ' On an exception the original text is put back, so a failed replacement leaves
            ' strContents unchanged.
            value = strSave
            listErrMessage.Add("  タグ名「" + strTagName + "」の属性「" + strAttributeName + "」の正規表現の置換でエラーが出ました　エラーメッセージ：" + ex.Message)
            Return False
        End Try
        ' A replacement that changes nothing returns True silently. A change sets flagReplace and
        ' adds a notice, but still returns True, so it is not counted as a contents error.
        If strSave = value Then
            Return True
        Else
            flagReplace = True
            listErrMessage.Add("  タグ名「" + strTagName + "」の属性「" + strAttributeName + "」の正規表現による置換をしました")
            Return True
        End If
    End Function

    ''' <summary>
    ''' Bounds the character count by cs.intMinLength and cs.intMaxLength. Types 1 and 6 skip both
    ''' bounds because for them these numbers mean something else or do not apply.
    ''' </summary>
    Public Function FuncCheckLength() As Boolean


        If Not flagRequired Then
            Return True
        End If
        ' A missing value is flagged only when a minimum length above zero is required.
        If strContents Is Nothing And cs.intMinLength > 0 Then
            listErrMessage.Add("  タグ名「" + strTagName + "」の属性「" + strAttributeName + "」の長さが最小の長さより小さいです")
            flagContentsError = True
        End If
        If strContents IsNot Nothing Then
            ' Going over the maximum records an error but keeps checking. Going under the minimum
            ' returns False.
            If strContents.Length > cs.intMaxLength Then
                If cs.intType <> 1 Then ' not numeric
                    If Not cs.intType = 6 Then
                        listErrMessage.Add("  タグ名「" + strTagName + "」の属性「" + strAttributeName + "」の長さが最大の長さより大きいです")
                        flagContentsError = True
                    End If
                End If
            End If
            If strContents.Length < cs.intMinLength Then
                If cs.intType <> 1 Then ' not numeric
                    If Not cs.intType = 6 Then
                        listErrMessage.Add("  タグ名「" + strTagName + "」の属性「" + strAttributeName + "」の長さが最小の長さより小さいです")
                        flagContentsError = True
                        Return False
                    End If
                End If
            End If
        End If

        Return True
    End Function
#End Region



End Class
