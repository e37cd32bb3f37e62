''' <summary>
''' Parses one piece of markup text into a tag record and checks it against the tag settings held in
''' csTagList.hashTag. FuncGetErrorPart moves the text before the next "&lt;" into strErr, and
''' FuncGetTagWhole moves one tag up to "&gt;" into strWole and hands it to FuncGetTagName.
''' FuncGetTagName extracts the name, sets the numeric kind through FuncSetKindsByTagName and passes
''' the rest of the tag to a ClassTagAttribute. FuncCheckTagContents and FuncCheckTagName then
''' validate the content and the name, appending to listErrMessage and raising the error flags. Kind
''' numbers come from hashTableTagName, filled in the constructor, and from hashTableTagName2, which
''' lives outside the instance, so later tags reuse numbers given to earlier unknown names.
''' </summary>
Public Class ClassTag
    ''' <summary>
    ''' Kind encoding used across the class: 0 is an empty tag ending in "/&gt;", and an opening tag
    ''' takes its name number (2 and up). A closing tag takes intKindsMAX minus that number.
    ''' intKindsErrorMAX minus 1, 2 or 3 marks an unreadable tag, a "?" tag and a "&lt;!-" comment.
    ''' </summary>
    Public intKinds As Integer 'タグの種類
    ''' <summary>
    ''' Built by FuncGetTagWhole, where runs of whitespace collapse to one character, so "&lt;a
    ''' href&gt;" is stored as "&lt;a href&gt;".
    ''' </summary>
    Public strWole As String 'タグ一つ全体
    ''' <summary>
    ''' Holds the text read before the next "&lt;". FuncCheckTagContents validates it, and a tagType
    ''' 7 replacement rewrites it in place.
    ''' </summary>
    Public strErr As String = "" 'タグの前の部分と内容
    Public strTagName As String 'タグの名前
    ''' <summary>
    ''' Maps each configured tag name to its number and is filled by the constructor.
    ''' FuncSetKindsByTagName falls back to hashTableTagName2 for names missing here.
    ''' </summary>
    Public hashTableTagName As New Hashtable() 'このタグのグループに入っているタグ名とkindsを入れたハッシュテーブル
    Public csAttribute As New ClassTagAttribute 'タグの属性１対象
    ''' <summary>
    ''' Cleared by FuncSetKindsByTagName and FuncGetTagName when the name has no configured entry,
    ''' so only configured tags stay required.
    ''' </summary>
    Public flagRequired As Boolean = True 'タグは必須か？
    Public intNo As Integer = -1 '何番目のタグか（内容の場合はー１にする）
    Public flagNoPairTag As Boolean = False '対になるタグがない場合は、Trueにする
    ''' <summary>
    ''' Each message starts with two spaces. Name and content checks both append here, so one tag
    ''' can collect several messages.
    ''' </summary>
    Public listErrMessage As New List(Of String) 'エラーのメッセージ
    Public flagContentsError As Boolean = False '内容にエラーがあった場合
    ''' <summary>
    ''' Set only by FuncCheckAndReplace, and only when the replacement actually changed the text.
    ''' </summary>
    Public flagReplace As Boolean = False '内容を置換した場合
    Public flagTagNameError As Boolean = False 'タグ名を長さ、使えない文字のエラーがあった場合
    ''' <summary>
    ''' Numbers the configured names 2, 3, 4 and so on, in the order the Hashtable enumerates
    ''' csTagList.hashTag, leaving 0 free for empty tags. Each instance takes its own copy at
    ''' construction.
    ''' </summary>
    Public Sub New()
        'タグの種類にタグ名を入れてハッシュテーブルを作る
        Dim i As Integer = 2
        For Each item As DictionaryEntry In csTagList.hashTag
            Dim key As String = CType(item.Key, String)
            hashTableTagName.Add(key, i)
            i = i + 1
        Next
    End Sub
    ''' <summary>
    ''' Looks up the settings by the name without its leading "/", so a closing tag is checked
    ''' against the same settings as its opening tag, and then branches on tagType. Unconfigured
    ''' names and unlisted tagType values pass with True. The first failing character or value rule
    ''' adds one message, sets flagContentsError and returns False.
    ''' </summary>
    Public Function FuncCheckTagContents() As Boolean
        '内容が設定に沿っているかチェックする
        If csTagList.hashTag.ContainsKey(If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName)) Then
            Dim cs As ClassTagIncludeElements = CType(csTagList.hashTag.Item(If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName)), ClassTagIncludeElements)
            If cs.tagType = 0 Then
                'タグの種類：特になし
                FuncCheckLength(strErr, cs)
                Return True

            ElseIf cs.tagType = 1 Then
                '数値のみ
                If Not IsNumeric(strErr) Then
                    listErrMessage.Add("  タグ名「" & If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName) + "」の値が数値ではありません")
                    flagContentsError = True
                    Return False
                End If
                ' IsNumeric has already accepted the text, and tagMaxLength and tagMinLength act
                ' as value bounds here. With a maximum of 100, "150" adds the larger-than-100
                ' message and returns False, while "100" passes because the test is strictly
                ' greater.
                Dim dblResult As Double
                ' Parsed as Double, so decimal and grouped numbers such as "1.5" and "1,000" are
                ' range checked too.
                If Double.TryParse(strErr, dblResult) Then
                    'ーーー値が大きすぎる場合ーーー
                    If dblResult > cs.tagMaxLength Then
                        listErrMessage.Add("  タグ名「" & If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName) + "」の値が" + cs.tagMaxLength.ToString() + "より大きいです")
                        flagContentsError = True
                        Return False
                    End If
                    'ーーー値が小さすぎる場合ーーー
                    If dblResult < cs.tagMinLength Then
                        listErrMessage.Add("  タグ名「" & If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName) + "」の値が" + cs.tagMinLength.ToString() + "より小さいです")
                        flagContentsError = True
                        Return False
                    End If
                End If

            ElseIf cs.tagType = 2 Then
                'アルファベット
                If Not IsAlphabet(strErr) Then
                    listErrMessage.Add("  タグ名「" & If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName) + "」の内容はアルファベットではありません")
                    flagContentsError = True
                    Return False
                End If
                ' The character class is tested before the length, so a text that fails both
                ' reports only the character error. The same order holds for the uppercase,
                ' lowercase and full-width branches.
                FuncCheckLength(strErr, cs)

            ElseIf cs.tagType = 3 Then
                'アルファベット大文字
                If Not IsUppercaseAlphabet(strErr) Then
                    listErrMessage.Add("  タグ名「" & If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName) + "」の内容はアルファベット大文字ではありません")
                    flagContentsError = True
                    Return False
                End If
                FuncCheckLength(strErr, cs)

            ElseIf cs.tagType = 4 Then
                'アルファベット小文字
                If Not IsLowercaseAlphabet(strErr) Then
                    listErrMessage.Add("  タグ名「" & If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName) + "」の内容はアルファベット小文字ではありません")
                    flagContentsError = True
                    Return False
                End If
                FuncCheckLength(strErr, cs)

            ElseIf cs.tagType = 5 Then
                '全角文字列
                If Not FuncCheckZENKAKU(strErr) Then
                    listErrMessage.Add("  タグ名「" & If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName) + "」の内容は全角文字列ではありません")
                    flagContentsError = True
                    Return False
                End If
                FuncCheckLength(strErr, cs)

            ElseIf cs.tagType = 6 Then
                '正規表現検索
                If Not FuncCheckPattern(strErr, cs) Then
                    ' When FuncCheckPattern fails on an exception it has already added its own
                    ' message, so that case ends with two messages.
                    listErrMessage.Add("  タグ名「" & If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName) + "」の内容が正規表現の検索で一致しません")
                    flagContentsError = True
                    Return False
                End If

            ElseIf cs.tagType = 7 Then
                '正規表現置換
                If Not FuncCheckAndReplace(strErr, cs) Then
                    ' No message is added here, because FuncCheckAndReplace records both
                    ' exceptions and replacements. strErr is passed ByRef, so a successful
                    ' replacement becomes the tag's content.
                    flagContentsError = True
                    Return False
                End If

            End If
        End If
        Return True
    End Function
    '📓ーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーー📓
    '📓　アルファベットだけのチェック　📓
    '📓ーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーー📓
    Public Function IsAlphabet(target As String) As Boolean
        'アルファベットだけかのチェック
        If target Is Nothing Then
            '[未入力]の場合は[true]を返却します
            Return True
        Else
            '[target]に含まれる改行コードをすべて取り除く
            target = target.Replace(vbCrLf, "")
            ' Only CR, LF and tabs are removed, so a space still fails the letter test below. "ab
            ' cd" returns False, while "ab" followed by vbCrLf and "cd" returns True.
            target = target.Replace(vbCr, "")
            target = target.Replace(vbLf, "")
            target = target.Replace(vbTab, "")

            '-----------------------------------------------------
            '[target]に文字以外のものが
            '含まれていればFalseを返却します。
            '-----------------------------------------------------
            For pos As Integer = 0 To target.Length - 1
                'アルファベットかどうか
                If Not Char.IsLetter(target(pos)) OrElse AscW(target(pos)) > &H7F Then
                    '文字列に文字以外のものが含まれていたので
                    'Falseを返します。
                    Return False
                End If
            Next pos

            '-----------------------------------------------------
            '[target]を文字列解釈([Shift-JIS][ASCII])した時の文字数を
            '取得し、それが一致しなければアルファベット以外の文字が含ま
            'れているということになります
            '厳密には文字列解釈を変えることで二重バイト文字列を単一バイ
            'ト文字列とカウントさせないという裏技的に設定をする事もでき
            'ます
            '-----------------------------------------------------
            Dim lenLen = Len(target)
            ' Code page 932 is Shift-JIS. Single-byte characters take 1 byte and full-width ones
            ' take 2, so equal counts mean every character is single-byte: "abc" gives 3 and 3,
            ' while "ａb" gives 2 and 3 and fails. Char.IsLetter alone would accept kana, kanji and
            ' full-width letters. Half-width katakana is single-byte here too, which is why the
            ' loop above refuses chars beyond ASCII.
            Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
            Dim lenByte = enc.GetByteCount(target)
            ' An empty text, or one made only of line breaks and tabs, gives 0 for both counts and
            ' returns True, the same as Nothing.
            If lenLen = lenByte Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    '📓ーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーー📓
    '📓　アルファベット　大文字だけのチェック　📓
    '📓ーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーー📓
    Public Function IsUppercaseAlphabet(target As String) As Boolean
        'アルファベット　大文字だけかのチェック
        If target Is Nothing Then
            '[未入力]の場合は[true]を返却します
            Return True
        Else
            '[target]に含まれる改行コードをすべて取り除く
            target = target.Replace(vbCrLf, "")
            target = target.Replace(vbCr, "")
            target = target.Replace(vbLf, "")
            target = target.Replace(vbTab, "")

            '-----------------------------------------------------
            '[target]に文字以外のものが
            '含まれていればFalseを返却します。
            '-----------------------------------------------------
            For pos As Integer = 0 To target.Length - 1
                'アルファベットかどうか
                If Not Char.IsLetter(target(pos)) OrElse AscW(target(pos)) > &H7F Then
                    '文字列に文字以外のものが含まれていたので
                    'Falseを返します。
                    Return False
                End If
            Next pos

            '-----------------------------------------------------
            '[target]を文字列解釈([Shift-JIS][ASCII])した時の文字数を
            '取得し、それが一致しなければアルファベット以外の文字が含ま
            'れているということになります
            '厳密には文字列解釈を変えることで二重バイト文字列を単一バイ
            'ト文字列とカウントさせないという裏技的に設定をする事もでき
            'ます
            '-----------------------------------------------------
            Dim lenLen = Len(target)
            ' Unlike IsAlphabet, a mismatch returns at once, so the case scan below only sees
            ' single-byte ASCII letters.
            Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
            Dim lenByte = enc.GetByteCount(target)
            If lenLen <> lenByte Then
                Return False
            End If

            '大文字しかふくまれていないか
            For pos As Integer = 0 To target.Length - 1
                ' Since only ASCII letters remain, rejecting lowercase leaves A to Z. "ABC"
                ' passes, while "ABc" fails at 'c'.
                If Char.IsLower(target(pos)) Then
                    Return False
                End If
            Next

            Return True
        End If
    End Function
    '📓ーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーー📓
    '📓　アルファベット　小文字だけのチェック　📓
    '📓ーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーーー📓
    Public Function IsLowercaseAlphabet(target As String) As Boolean
        'アルファベット　小文字だけかのチェック
        If target Is Nothing Then
            '[未入力]の場合は[true]を返却します
            Return True
        Else
            '[target]に含まれる改行コードをすべて取り除く
            target = target.Replace(vbCrLf, "")
            target = target.Replace(vbCr, "")
            target = target.Replace(vbLf, "")
            target = target.Replace(vbTab, "")

            '-----------------------------------------------------
            '[target]に文字以外のものが
            '含まれていればFalseを返却します。
            '-----------------------------------------------------
            For pos As Integer = 0 To target.Length - 1
                'アルファベットかどうか
                If Not Char.IsLetter(target(pos)) OrElse AscW(target(pos)) > &H7F Then
                    '文字列に文字以外のものが含まれていたので
                    'Falseを返します。
                    Return False
                End If
            Next pos

            '-----------------------------------------------------
            '[target]を文字列解釈([Shift-JIS][ASCII])した時の文字数を
            '取得し、それが一致しなければアルファベット以外の文字が含ま
            'れているということになります
            '厳密には文字列解釈を変えることで二重バイト文字列を単一バイ
            'ト文字列とカウントさせないという裏技的に設定をする事もでき
            'ます
            '-----------------------------------------------------
            Dim lenLen = Len(target)
            Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
            Dim lenByte = enc.GetByteCount(target)
            If lenLen <> lenByte Then
                Return False
            End If

            '小文字しかふくまれていないか
            For pos As Integer = 0 To target.Length - 1
                ' Mirror of the uppercase scan: "abc" passes, "abC" fails at 'C', and an empty
                ' text still returns True.
                If Char.IsUpper(target(pos)) Then
                    Return False
                End If
            Next

            Return True
        End If
    End Function
    ''' <summary>
    ''' Accepts text whose Shift-JIS byte count is exactly twice its character count after line
    ''' breaks and tabs are removed. "あい" is 2 characters and 4 bytes and passes, while "あa" is 2
    ''' and 3 and fails. Nothing, empty, or line-break-only text returns True.
    ''' </summary>
    Public Function FuncCheckZENKAKU(value As String) As Boolean
        'ーーー全角文字列かどうか？ーーー
        If value Is Nothing Then
            Return True
        ElseIf String.IsNullOrEmpty(value) Then
            Return True
        End If

        value = value.Replace(vbCrLf, "")
        value = value.Replace(vbCr, "")
        value = value.Replace(vbLf, "")
        value = value.Replace(vbTab, "")

        '全角のみでは2倍になるので，それをチェックする

        Dim lenLen = Len(value)
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        Dim lenByte = enc.GetByteCount(value)
        If lenLen * 2 <> lenByte Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Returns whether cs.tagStrMatch matches anywhere in value under cs.tagRegexOptions. An
    ''' exception from the regex, such as one from an invalid pattern, is reported with its message
    ''' and treated as no match.
    ''' </summary>
    Public Function FuncCheckPattern(value As String, cs As ClassTagIncludeElements) As Boolean
        '　■正規表現による検索
        Dim blnMatch As Boolean
        Try
            blnMatch = System.Text.RegularExpressions.Regex.IsMatch(value, cs.tagStrMatch, cs.tagRegexOptions)
        Catch ex As Exception
            listErrMessage.Add("  タグ名「" & If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName) & "」の正規表現の検索でエラーが出ました　エラーメッセージ：" & ex.Message)
            Return False
        End Try

        If blnMatch Then
            'ーーーー一致したらーーー
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Replaces every match of cs.tagStrMatch with cs.tagStrReplace. Because value is ByRef, the
    ''' caller's text changes too. On an exception value is restored and False returned; otherwise
    ''' the result is True.
    ''' </summary>
    Public Function FuncCheckAndReplace(ByRef value As String, cs As ClassTagIncludeElements) As Boolean
        '　■正規表現による置換
        '実際の置換直前のものを保存
        Dim strValueBefore = value
        Try
            value = System.Text.RegularExpressions.Regex.Replace(value, cs.tagStrMatch, cs.tagStrReplace, cs.tagRegexOptions)
        Catch ex As Exception
            value = strValueBefore
            listErrMessage.Add("  タグ名「" & If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName) & "」の正規表現の置換でエラーが出ました　エラーメッセージ：" & ex.Message)
            Return False
        End Try

        ' Comparing with the saved copy is how a change is detected. A pattern that matches but
        ' produces the same text counts as no replacement, and no note is added.
        If strValueBefore = value Then
            'ーーー置換前と同じだったら変更なしとみなす　終了ーーー
            Return True
        Else
            '置換した場合はフラッグを立てる
            flagReplace = True
            listErrMessage.Add("  タグ名「" & If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName) & "」の正規表現による置換をしました")
            Return True
        End If
    End Function

    ''' <summary>
    ''' Lengths are counted in UTF-16 characters, so "あい" has length 2. Being too long or too short
    ''' adds a message and sets flagContentsError, but only too short returns False. The bound
    ''' comparisons skip tagType 6.
    ''' </summary>
    Public Function FuncCheckLength(strContents As String, cs As ClassTagIncludeElements) As Boolean
        'ーーー長さを最低と最大を超えていないか調べるーーー
        If strContents Is Nothing And cs.tagMinLength > 0 Then
            listErrMessage.Add("  タグ名「" & If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName) & "」の長さが最小の長さより小さいです")
            flagContentsError = True
        End If
        If strContents IsNot Nothing Then
            If strContents.Length > cs.tagMaxLength Then
                If cs.tagType <> 6 Then
                    listErrMessage.Add("  タグ名「" & If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName) & "」の長さが最大の長さより大きいです")
                    flagContentsError = True
                End If
            End If
        End If
        If strContents IsNot Nothing Then
            If strContents.Length < cs.tagMinLength Then
                If cs.tagType <> 6 Then
                    listErrMessage.Add("  タグ名「" & If(strTagName(0) = "/", strTagName.Substring(1, strTagName.Length - 1), strTagName) & "」の長さが最小の長さより小さいです")
                    flagContentsError = True
                    Return False
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Decides intKinds from the name in text and from the ending of strWole, which must already
    ''' hold the whole tag. The special forms are tested first, in order: a name starting "?", a tag
    ''' ending "/&gt;" (kind 0), one ending "?&gt;", and one starting "&lt;!-" and ending "-&gt;".
    ''' So "&lt;br/&gt;" becomes kind 0 before its name is looked up.
    ''' </summary>
    Public Function FuncSetKindsByTagName(text As String) As Boolean
        'タグ名からタグの種類を決める
        If text(0) = "?" Then
            '"?"コメントの場合
            intKinds = intKindsErrorMAX - 2
            Return True
        ElseIf strWole(strWole.Length - 2) = "/" And strWole(strWole.Length - 1) = ">" Then
            'ーーー空のタグ（内容のないタグ）ーーー
            intKinds = 0
            Return True
        ElseIf strWole(strWole.Length - 2) = "?" And strWole(strWole.Length - 1) = ">" Then
            'ーーー"?タグ"の場合 <?xml version="1.0" encoding="UTF-8" ?>ーーー
            intKinds = intKindsErrorMAX - 2
            Return True
        ElseIf strWole(0) = "<" And strWole(1) = "!" And strWole(2) = "-" And strWole(strWole.Length - 2) = "-" And strWole(strWole.Length - 1) = ">" Then
            'ーーーコメントの場合　<!-----   -----！>ーーー
            intKinds = intKindsErrorMAX - 3
            Return True
        End If
        Dim textTemp As String = ""
        'ーーーーー「/」から始まっているタグーーーー
        If text(0) = "/" Then
            ' A closing name is looked up without its slash, so "</item>" shares the number of
            ' "<item>" and gets intKindsMAX minus it.
            textTemp = text
            textTemp = Mid(textTemp, 2)
            If Not hashTableTagName.ContainsKey(textTemp) Then
                If Not hashTableTagName2.ContainsKey(textTemp) Then
                    ' A new unknown name is numbered after every existing one. With 3 configured
                    ' names and one unknown already stored, the next gets 3 + 1 + 2 = 6. A closing
                    ' tag seen first registers the bare name, so its later opening tag receives
                    ' the same number.
                    hashTableTagName2.Add(textTemp, hashTableTagName.Count + hashTableTagName2.Count + 2)
                    intKinds = intKindsMAX - hashTableTagName2.Item(textTemp)
                    flagRequired = False
                Else
                    intKinds = intKindsMAX - hashTableTagName2.Item(textTemp)
                    flagRequired = False
                End If
                Return True
            End If
        Else
            Dim key As String = text
            If Not hashTableTagName.ContainsKey(key) Then
                If Not hashTableTagName2.ContainsKey(key) Then
                    hashTableTagName2.Add(key, hashTableTagName.Count + hashTableTagName2.Count + 2)
                    intKinds = hashTableTagName2.Item(key)
                    flagRequired = False
                Else
                    intKinds = hashTableTagName2.Item(key)
                    flagRequired = False
                End If
                Return True
            End If
        End If
        'この下は上のハッシュテーブルタグ名に設定されているものの処理
        If text(0) = "/" Then
            text = Mid(text, 2)
            intKinds = intKindsMAX - hashTableTagName.Item(text)
        Else
            intKinds = hashTableTagName.Item(text)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Works on a copy of strWole: it drops the leading "&lt;", skips whitespace, then reads the
    ''' name up to whitespace, "/&gt;" or "&gt;". A name ended by "&gt;" returns at once and keeps
    ''' the existing csAttribute. Otherwise a new ClassTagAttribute parses the rest of the tag and
    ''' replaces csAttribute.
    ''' </summary>
    Public Function FuncGetTagName() As Boolean
        'strWoleからタグの種類を得る
        Dim strWoleTemp As String = strWole
        If Not FuncOneCharErase(strWoleTemp) Then
            Return False
        End If
        Dim strResult As String
        'ーーースペースを取り除くーーー
        While strWoleTemp(0) = vbTab Or Char.IsWhiteSpace(strWoleTemp(0))
            If Not FuncOneCharErase(strWoleTemp) Then
                ' A remainder made only of whitespace marks the tag as unreadable and returns
                ' False.
                intKinds = intKindsErrorMAX - 1
                Return False
            End If
        End While
        'ーーータグ名を取得ーーーー
        Dim i As Integer = 0
        While Not Char.IsWhiteSpace(strWoleTemp(i))
            strResult = strResult + strWoleTemp(i)
            i = i + 1
            'ーーー"/>" もしくは ">" で終わった場合ーーー（最終結果を返す）
            If i + 1 < strWoleTemp.Length AndAlso strWoleTemp(i) = "/" AndAlso strWoleTemp(i + 1) = ">" Then
                strTagName = strResult
                FuncSetKindsByTagName(strTagName)
                ' Kind 0 appends the empty-tag suffix strEmptyTag, so empty tags are found in the
                ' settings under that suffixed name.
                If intKinds = 0 Then
                    strTagName = strTagName + strEmptyTag
                End If
                csAttribute.flagCorrectPartsOrder = True
                Exit While
            ElseIf strWoleTemp(i) = ">" Then
                ' A tag such as "<a>" has nothing after its name, so no attribute parse runs.
                strTagName = strResult
                FuncSetKindsByTagName(strTagName)
                csAttribute.flagCorrectPartsOrder = True
                Return True
            End If
            ' Reaching the last character without a terminator, as with "abc", returns False and
            ' leaves strTagName unset.
            If i >= strWoleTemp.Length - 1 Then
                Return False
            End If
        End While
        ' The kind is set again from the raw name, which still carries any "/", before the slash
        ' is stripped for the settings lookup.
        FuncSetKindsByTagName(strResult)
        'ーーータグが「/」から始まっている場合ーーー
        If strResult(0) = "/" Then
            strResult = strResult.Substring(1, strResult.Length - 1)
        End If

        '属性、内容解析クラスを準備
        'ここからはもうdoubleなし
        '「>」もしくは「"/>」で終わる
        Dim csReadAttributeTemp As New ClassTagAttribute()
        If intKinds = 0 Then
            'ーーー空のタグーーー
            csReadAttributeTemp.strTagName = strResult + strEmptyTag
            ' The Contains test keeps the suffix from being added twice.
            If strResult.Contains(strEmptyTag) = False Then
                strResult = strResult + strEmptyTag
            End If
        Else
            csReadAttributeTemp.strTagName = strResult
        End If

        If csTagList.hashTag.ContainsKey(strResult) Then
            '設定がある場合
            csReadAttributeTemp.csTagIncludeElements = CType(csTagList.hashTag.Item(strResult), ClassTagIncludeElements)
        Else
            '設定がない場合
            Dim csTemp As New ClassTagIncludeElements()
            ' Unconfigured names get a blank settings object with flagYesNoElements False and are
            ' marked not required.
            csTemp.flagYesNoElements = False
            csReadAttributeTemp.csTagIncludeElements = csTemp
            flagRequired = False
        End If
        '属性と内容解析
        csReadAttributeTemp.FuncParseElement2(Mid(strWoleTemp, i + 1))
        csAttribute = csReadAttributeTemp
        ' strTagName loses any leading "/" here, while intKinds still shows whether the tag
        ' closes.
        strTagName = strResult
        '属性の有無の設定のテスト
        If csTagList.hashTag.ContainsKey(strResult) Then    '設定がある場合
            ' When a tag configured without attributes has parsed attributes, a message is added,
            ' but no flag is set and True is still returned.
            If CType(csTagList.hashTag.Item(strResult), ClassTagIncludeElements).flagYesNoElements = False AndAlso csAttribute.listCsSetAttributeAndContent.Count > 0 Then
                listErrMessage.Add("  属性がないタグに設定されてますが属性があります")
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Removes one leading character, or all leading whitespace when the first character is
    ''' whitespace. This is why whitespace runs collapse in strErr and strWole. Returns False for
    ''' Nothing or when nothing is left, which callers treat as end of input. text must not be empty
    ''' on entry.
    ''' </summary>
    Public Function FuncOneCharErase(ByRef text As String) As Boolean
        If text Is Nothing Then
            Return False
        End If
        If text(0) = vbTab Or Char.IsWhiteSpace(text(0)) Then
            text = text.TrimStart()
        Else
            text = Mid(text, 2)
        End If
        If text.Length <= 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Handles a "&lt;" found before the current tag's "&gt;". It reads from a copy, so the
    ''' caller's text still starts at that "&lt;" and the next tag can be parsed from it. The
    ''' characters after the "&lt;", up to whitespace or the end, become strTagName, and the kind is
    ''' set to unreadable.
    ''' </summary>
    Public Function FuncNothingCloseBracket(ByRef text As String) As Boolean
        '　途中で一連のもの終わりがたりない場合　エラーで何も閉じ
        Dim strWoleTemp As String = text
        If Not FuncOneCharErase(strWoleTemp) Then
            Return False
        End If
        Dim strResult As String
        'ーーースペースを取り除くーーー
        While strWoleTemp(0) = vbTab Or Char.IsWhiteSpace(strWoleTemp(0))
            If Not FuncOneCharErase(strWoleTemp) Then
                intKinds = intKindsErrorMAX - 1
                Return False
            End If
        End While
        'ーーータグ名を取得ーーーー
        Dim i As Integer = 0
        While Not Char.IsWhiteSpace(strWoleTemp(i))
            strResult = strResult + strWoleTemp(i)
            i = i + 1
            ' Running to the end without meeting whitespace ends the same way as finding
            ' whitespace.
            If i >= strWoleTemp.Length Then
                strTagName = strResult
                intKinds = intKindsErrorMAX - 1
                listErrMessage.Add("  不明なエラーです")
                Return True
            End If
        End While
        strTagName = strResult
        intKinds = intKindsErrorMAX - 1
        listErrMessage.Add("  不明なエラーです")
        Return True
    End Function
    ''' <summary>
    ''' Copies characters into strWole until "&gt;" while consuming them from text. i keeps the
    ''' opening "&lt;" from counting as an unclosed bracket, and any later "&lt;" hands over to
    ''' FuncNothingCloseBracket. Returns False if text runs out before "&gt;".
    ''' </summary>
    Public Function FuncGetTagWhole(ByRef text As String) As Boolean
        '一つのタグの範囲の取得
        Dim i As Integer = 0
        While text(0) <> ">"
            'ーーー途中で一連のもの終わりがたりない場合　エラーで何も閉じ
            If text(0) = "<" And i > 0 Then
                FuncNothingCloseBracket(text)
                Return True
            End If
            strWole = strWole + text(0)
            If Not FuncOneCharErase(text) Then
                Return False
            End If
            i = i + 1
        End While
        If text(0) = ">" Then
            strWole = strWole + text(0)
            ' If ">" was the last character, text is left empty. The False result and
            ' FuncGetTagName's result are both ignored.
            FuncOneCharErase(text)
            FuncGetTagName()
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Moves the characters before the next "&lt;" from text into strErr. Whitespace runs collapse,
    ''' so "a   b&lt;" leaves strErr as "a b" and text as "&lt;". Running out before a "&lt;"
    ''' returns False but keeps what was read.
    ''' </summary>
    Public Function FuncGetErrorPart(ByRef text As String) As Boolean
        If text.Length <= 0 Then
            Return True
        Else
            While text(0) <> "<"
                strErr = strErr + text(0)
                If Not FuncOneCharErase(text) Then
                    Return False
                End If
            End While
            Return True
        End If
    End Function

    ''' <summary>
    ''' Shared, so it needs no instance. An empty string returns True.
    ''' </summary>
    Public Shared Function FuncCheckPureString(text As String) As Boolean
        '純粋に＜や＞だけが入っていなければ True
        For i As Integer = 0 To text.Length - 1
            If text(i) = "<" Or text(i) = ">" Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Checks the name only for kind 0 and kinds 2 through intKindsMAX. Other kinds, such as
    ''' comments and error kinds, return False without a message. Kinds from intKindsMAX / 2 upward
    ''' count as closing tags and lose their leading "/" first, since "/" is itself in the forbidden
    ''' list.
    ''' </summary>
    Public Function FuncCheckTagName() As Boolean
        If intKinds = 0 OrElse (intKinds >= 2 And intKinds <= intKindsMAX) Then
            Dim text = strTagName
            If intKinds >= intKindsMAX / 2 AndAlso intKinds <= intKindsMAX AndAlso text(0) = "/" Then
                text = text.Substring(1, text.Length - 1)
            End If
            Dim strArray() As String = {"!", Chr(34), "#", "$", "%", "&", "’",
                                        "=", "^", "~", "¥", "|", "@", "`",
                                        ";", "+", "*", "､", "｡", "<", ">",
                                        "/", "･", "?", "｢", "｣",
                                        "[", "]", "(", ")", "{", "}", "【", "】",
                                        vbNullChar}
            Dim str As String
            For i As Integer = 0 To strArray.Length - 1
                str = strArray(i)
                ' Each entry is tested as a substring. The first forbidden character found adds
                ' one message, sets flagTagNameError and stops the scan.
                If text.Contains(str) Then  '指定された文字を含む場合
                    Me.listErrMessage.Add("  タグ名「" & strTagName & "」に使えない文字が使われています")
                    flagTagNameError = True
                    Return False
                End If
            Next
            Return True
        End If
        Return False
    End Function
End Class
