''' <summary>
''' Holds the global state shared by the tag checker and the routines that use it. That state
''' includes the parsed parts in arrayCs and listStrRichTextBox, the per-tag attribute rules in
''' hashTagNameAndStAttribute and the collected messages in listErrorMessage. FuncCheckTagByTag
''' walks the text and appends each tag, text run or unreadable part to both lists with a running
''' intNo, then calls FuncCheckConsistencyXML2, which matches opening and closing names on a stack.
''' FuncCheckConsistencyXML is a second pairing check by intKinds: it keeps deleting an opening part
''' together with the closing part whose kind adds up with it to intKindsMAX.
''' FuncCheckIsThereKindsFromArrayList, FuncCheckIsThereKindsFromArrayList2 and
''' FuncDeleteFromArrayList carry out those removals.
''' </summary>
Module Module1
    ''' <summary>
    ''' debug用のフラグ
    ''' </summary>
    ''' <remarks></remarks>
    Public debugFlagConstructor As Boolean = False

    ''' <summary>
    ''' タグ構造体の分析データの集合
    ''' </summary>
    ''' <remarks></remarks>
    Public arrayCs As New ArrayList

    ''' <summary>
    ''' タグリスト
    ''' </summary>
    ''' <remarks></remarks>
    Public csTagList As New ClassTagList

    ''' <summary>
    ''' 属性関係の記事項目
    ''' 　1：必須属性か否か、　2：「属性名」、　3：入出力において、出力する場合は非ゼロ、入力する場合は非-999、必ず出力でなければならばゼロ、　4：属性の「タイプサンプル」、　　5：）属性の値の型「0:文字列」、「1:数字の文字列 .」、「-1:数字」、　6：文字列の長さの最大値、　7：文字列の長さの最小値、　8：英大小文字の差異があるか否か、　9：値の一致する条件「上記0の時：-1:値と一致する場合、0 or 1:値と一致しない場合（0:小文字小文字、1：問わない）、 」　上記0でない時は 0、　10：改行があるか否か（0:指定なし、1:改行があるか、-1:改行がないか）、　11：複数の値をとることが可能か否か（0:今まで通り、1:可能、　12：囲まれる引用符の種類 (0:ダブルクオート、１：シングルクオート、２-999以上:末端ノードの允許値のタイプ（これがID）を示す。値は All Particularsの2列目に記載された3000-3999等の値）、 13: 3）入出力において、出力する場合は非ゼロ、入力する場合は非-999、必ず出力でなければならない時は0 の場合の デフォルト値、　14: 1かつ"属性の値の型"=0の場合、12で示されたタイプのサンプルの配列の数、それ以外ノードは0
    ''' </summary>
    ''' <remarks></remarks>
    Public listAttributeSt As New List(Of stAttribute)

    ''' <summary>
    ''' One attribute rule of a tag; hashTagNameAndStAttribute maps a tag name to a List of these.
    ''' ClassSerialize copies every field to and from parallel arrays in ClassSaveXML, so a new
    ''' field needs a matching array there to survive a save and load. Because this is a Structure,
    ''' an element read from a List is a copy, and changing it does not change the list unless it is
    ''' stored back.
    ''' </summary>
    Public Structure stAttribute
        ''' <summary>
        ''' タグ
        ''' </summary>
        ''' <remarks></remarks>
        Public tagName As String

        ''' <summary>
        ''' 属性の名前
        ''' </summary>
        ''' <remarks></remarks>
        Public attributeName As String

        ''' <summary>
        ''' 属性の値のタイプ 0:文字列　1:数字の文字列　-1:数字
        ''' </summary>
        ''' <remarks></remarks>
        Public intType As Integer

        ''' <summary>
        ''' 文字列の長さの最大値
        ''' </summary>
        ''' <remarks></remarks>
        Public intMaxLen As Long

        ''' <summary>
        ''' 文字列の長さの最小値
        ''' </summary>
        ''' <remarks></remarks>
        Public intMinLen As Long

        ''' <summary>
        ''' 英大小文字の差異があるか否か
        ''' </summary>
        ''' <remarks></remarks>
        Public flagUpLowDifference As Boolean

        ''' <summary>
        ''' 0:値と一致、1:値と一致しない場合
        ''' </summary>
        ''' <remarks></remarks>
        Public intRadioButton As Integer

        ''' <summary>
        ''' 正規表現判定条件
        ''' </summary>
        ''' <remarks></remarks>
        Public strMatch As String

        ''' <summary>
        ''' 正規表現置換条件
        ''' </summary>
        ''' <remarks></remarks>
        Public strReplace As String

        ''' <summary>
        ''' 正規表現オプション（正規表現書式判定用、正規表現置換用）
        ''' </summary>
        ''' <remarks></remarks>
        Public regexOptions As System.Text.RegularExpressions.RegexOptions

    End Structure

    ''' <summary>
    ''' ハッシュテーブル　キー：タグの名称　データ：属性の構造体、項目の構造体
    ''' </summary>
    ''' <remarks></remarks>
    Public hashTagNameAndStAttribute As New Hashtable


    ''' <summary>
    ''' タグとコンテンツの集まりを１行ずつ格納
    ''' </summary>
    ''' <remarks></remarks>
    Public listStrRichTextBox As New List(Of ClassTag)

    ''' <summary>
    ''' 属性に空タグがセットされていた状態を示すステート（値を一切空白無しで入れないとエラー）(csTagListクラスの関数でセットされる)
    ''' </summary>
    ''' <remarks></remarks>
    Public strEmptyTag As String = "369867934"

    ''' <summary>
    ''' 属性に空タグがセットされていた状態を示すステート2（何も入らなくてもエラーにならない）(csTagListクラスの関数でセットされる)
    ''' </summary>
    ''' <remarks></remarks>
    Public strEmptyTag2 As String = "（空タグ）"

    ''' <summary>
    ''' 最終的なエラーメッセージを格納
    ''' </summary>
    ''' <remarks></remarks>
    Public listErrorMessage As New List(Of String)

    ''' <summary>
    ''' 同じタグ名のタグの数
    ''' </summary>
    ''' <remarks></remarks>
    Public intKindsMAX As Integer = 100000


    ''' <summary>
    ''' タグ名の最大数
    ''' </summary>
    ''' <remarks></remarks>
    Public intKindsErrorMAX As Integer = 1000000

    ''' <summary>
    ''' 入出力タグが出力タグであるか、入力タグかない場合ノードの内容は入れ必要があるとか示す 1:は 入出力タグが出力タグ　0:は入力タグかない場合ノードの内容は入れ必要、2:ノードの内容は入れ必要はないが入れたらダメ
    ''' </summary>
    ''' <remarks></remarks>
    Public hashTableTagName2 As New Hashtable


    ''' <summary>
    ''' デフォルトのMAX文字列数
    ''' </summary>
    ''' <remarks></remarks>
    Public intDefaultMaxLength As Integer = 255


    Public intDefaultMaxLength2 As Integer = 8000


    ''' <summary>
    ''' デフォルトのMIN文字列数
    ''' </summary>
    ''' <remarks></remarks>
    Public intDefaultMinLength As Integer = 0

    Public lstSerchStr As New List(Of String)


    ''' <summary>
    ''' RootがXMLタグ以外のものでRootエラーが発生するかを示す 
    ''' </summary>
    ''' <remarks></remarks>
    Public flagRootError As Boolean = False


#Region "デバッグ関数"
    Public Sub FuncShowArrayList(arr As ArrayList)
        For i As Integer = 0 To arr.Count - 1
        Next
    End Sub

    Public Sub FuncShowArrayList2(arr As ArrayList)

        For i As Integer = 0 To arr.Count - 1
            If CType(arr(i), ClassTag).strTagName Is Nothing Then
                Dim s2 As String = CType(arr(i), ClassTag).strErr
            End If
        Next
    End Sub
#End Region
    ''' <summary>
    ''' Looks for parts of kind intKinds and removes at most one matched pair per call: an opening
    ''' part of kind k and a later closing part of kind intKindsMAX - k. It returns True after a
    ''' removal, and also whenever any part of that kind exists. It returns False with flagErr unset
    ''' when no such part exists or the first one met has kind 999, and False with flagErr set when
    ''' the list shape or the removal fails.
    ''' </summary>
    Public Function FuncCheckIsThereKindsFromArrayList(ByRef arr As ArrayList, intKinds As Integer, ByRef flagErr As Boolean) As Boolean
        ' arr2 refers to the same ArrayList as arr, so removals change the caller's list directly;
        ' the later arr = arr2 assignments keep the same object.
        Dim arr2 As ArrayList = arr
        Dim flagOneTime As Boolean = False

        For i As Integer = 0 To arr.Count - 1
            If CType(arr2(i), ClassTag).intKinds = intKinds Then
                flagOneTime = True
                ' Kinds 0 and 1 are parts sitting between tags; FuncCheckTagByTag gives text
                ' content kind 1. The element before such a part is taken as the opener, the
                ' following run of kind 0 or 1 parts is skipped, and the first other part is taken
                ' as the closer. A part at index 0, or one with no later part of another kind,
                ' sets flagErr.
                If intKinds = 0 Or intKinds = 1 Then
                    If i <= 0 Then
                        flagErr = True
                        Return False
                    End If

                    If arr2.Count = 1 Then
                        arr2.RemoveAt(0)
                        Return True
                    End If

                    ' Example with intKindsMAX 100000 and kinds [5, 1, 1, 99995]: the kind-1 part
                    ' at index 1 gives iBf 0, and ii moves from 2 to 3. Since 99995 is above 5 and
                    ' 5 + 99995 is 100000, indices 0 to 3 are removed together.
                    Dim ii As Integer = i + 1
                    Dim iikindsIn As Integer = CType(arr2(i - 1), ClassTag).intKinds
                    Dim iBf As Integer = i - 1
                    If ii >= arr2.Count Then
                        flagErr = True
                        Return False
                    End If
                    While CType(arr2(ii), ClassTag).intKinds = 0 Or CType(arr2(ii), ClassTag).intKinds = 1
                        ii = ii + 1
                        If ii >= arr2.Count Then
                            flagErr = True
                            Return False
                        End If

                    End While
                    ' Only a later part with a larger kind whose sum with the opener's kind is
                    ' exactly intKindsMAX counts as the closer; otherwise Continue For moves on to
                    ' the next part of this kind.
                    If CType(arr2(ii), ClassTag).intKinds > iikindsIn Then



                        If (CType(arr2(ii), ClassTag).intKinds + iikindsIn) = intKindsMAX Then
                            If FuncDeleteFromArrayList(arr2, iBf, ii) = True Then
                                arr = arr2
                                Return True
                            Else
                                flagErr = True
                                Return False
                            End If
                        End If
                    End If
                    Continue For

                ElseIf intKinds = 999 Then
                    Return False
                End If
                ' For tag kinds only an adjacent pair counts: part i is removed with part i + 1
                ' when the next kind is larger and both add up to intKindsMAX, for example 7 and
                ' 99993. The bounds test comes first, so AndAlso never reads past the end.
                If i + 1 < arr2.Count AndAlso CType(arr2(i), ClassTag).intKinds < CType(arr2(i + 1), ClassTag).intKinds Then
                    If (CType(arr2(i), ClassTag).intKinds + CType(arr2(i + 1), ClassTag).intKinds = intKindsMAX) Then

                        If FuncDeleteFromArrayList(arr2, i, i + 1) = True Then
                            arr = arr2
                            Return True
                        Else
                            flagErr = True
                            Return False
                        End If
                    End If
                End If
            End If

        Next

        ' Reaching here means nothing was removed, but True still tells the caller that parts of
        ' this kind remain.
        If flagOneTime Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Peels pairs from both ends while the first and last kinds add up to intKindsMAX; for example
    ''' [3, 10, 99997] loses 3 and 99997 and stops at [10]. It returns True if at least one pair was
    ''' removed, False if none was, and True at once for an empty list. Removals act on the caller's
    ''' list, because arr2 is the same object.
    ''' </summary>
    Public Function FuncCheckIsThereKindsFromArrayList2(ByRef arr As ArrayList) As Boolean
        Dim arr2 As ArrayList = arr
        Dim flagOneTime As Boolean = False

        If arr2.Count = 0 Then
            Return True
        End If

        While True
            Dim intKinds As Integer = CType(arr2(0), ClassTag).intKinds
            Dim intKinds2 As Integer = CType(arr2(arr2.Count - 1), ClassTag).intKinds
            If (intKinds + intKinds2 = intKindsMAX) Then

                ' RemoveAt(0) runs first, so Count - 1 is taken on the shortened list and still
                ' points at the last part.
                arr2.RemoveAt(0)
                arr2.RemoveAt(arr2.Count - 1)
                flagOneTime = True

            Else
                Exit While
            End If
        End While

        If flagOneTime Then
            arr = arr2
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Removes the inclusive range idxL to idxR, so idxL 2 and idxR 5 remove four parts. Any
    ''' exception from RemoveRange, such as a range outside the list, is caught and reported as
    ''' False, which callers turn into flagErr.
    ''' </summary>
    Public Function FuncDeleteFromArrayList(ByRef arr As ArrayList, idxL As Integer, idxR As Integer) As Boolean
        Try
            arr.RemoveRange(idxL, idxR - idxL + 1)
            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Matches opening and closing tags with a stack of ClassTag and marks unmatched parts with
    ''' flagContentsError and flagNoPairTag, returning False when any part was marked. Parts of kind
    ''' 0 or 1 and the ?xml declaration are skipped. Parts of kind intKindsErrorMAX - 3 or above are
    ''' neither pushed nor matched.
    ''' </summary>
    Public Function FuncCheckConsistencyXML2(ByRef arr As List(Of ClassTag)) As Boolean

        Dim stk As New Generic.Stack(Of ClassTag)
        Dim arrErr As New ArrayList
        For i As Integer = 0 To arr.Count - 1

            If arr(i).intKinds = 0 Or arr(i).intKinds = 1 Then
                Continue For
            End If
            If arr(i).strTagName = "?xml" Then Continue For




            For s As Integer = 0 To stk.Count - 1

            Next

            ' The kind test comes before the name test, so AndAlso reads strTagName(0) only for
            ' parts below the error range. A name starting with "/" is a closing tag and is
            ' compared without that character.
            If arr(i).intKinds < intKindsErrorMAX - 3 AndAlso arr(i).strTagName(0) = "/" Then

                If stk.Count > 0 Then
                    If stk.Peek.strTagName = arr(i).strTagName.Substring(1, arr(i).strTagName.Length - 1) Then

                        stk.Pop()
                    Else
                        ' On a mismatch the top is popped and the entry below it is tried. If that
                        ' one matches, the popped tag is taken as unclosed and marked: <a><b></a>
                        ' marks b and pops a. Otherwise the closing tag is taken as stray:
                        ' <a><b></c> marks /c and pushes b back, so the stack is as before.
                        Dim clsTmp As ClassTag = stk.Peek
                        stk.Pop()
                        If stk.Count > 0 AndAlso stk.Peek.strTagName = arr(i).strTagName.Substring(1, arr(i).strTagName.Length - 1) Then
                            stk.Pop()
                            arrErr.Add(clsTmp)
                            clsTmp.flagContentsError = True
                            clsTmp.flagNoPairTag = True

                            ' Writes the marked tag into the list entry with the same intNo,
                            ' searching only entries up to the current one, where the opener must
                            ' lie.
                            For ii As Integer = 0 To i
                                If clsTmp.intNo = arr(ii).intNo Then

                                    arr(ii) = clsTmp
                                    Exit For
                                End If
                            Next

                        Else
                            arrErr.Add(arr(i))
                            stk.Push(clsTmp)
                            arr(i).flagContentsError = True
                            arr(i).flagNoPairTag = True
                        End If
                    End If
                Else
                    stk.Push(arr(i))
                End If
            Else
                If arr(i).intKinds < intKindsErrorMAX - 3 Then
                    stk.Push(arr(i))
                End If
            End If
        Next


        For s As Integer = 0 To arrErr.Count - 1

        Next


        If arrErr.Count > 0 Then
            Return False
        End If


        Return True
    End Function

    ''' <summary>
    ''' Pairs parts by intKinds instead of by name, in passes over kinds 0 to hashTableTagName.Count
    ''' + 1 + hashTableTagName2.Count, until nothing more can be removed. It returns True only when
    ''' every part was removed; leftover parts get flagNoPairTag on their listStrRichTextBox
    ''' entries. The ArrayList is passed ByVal but is a reference type, so the caller's list loses
    ''' the matched parts.
    ''' </summary>
    Public Function FuncCheckConsistencyXML(arr As ArrayList) As Boolean
        ' tg is a new ClassTag, created here only to read hashTableTagName.Count.
        Dim tg As New ClassTag
        Dim arr2 As ArrayList = arr
        ' VB bounds are inclusive, so the last slot, index hashTableTagName.Count + 2 +
        ' hashTableTagName2.Count, is one beyond the highest kind the pass loop reads.
        Dim flagKindFinished(tg.hashTableTagName.Count + 2 + hashTableTagName2.Count) As Boolean
        If CType(arr2(0), ClassTag).intKinds = intKindsErrorMAX - 2 Then
            FuncDeleteFromArrayList(arr2, 0, 0)
        End If
        FuncShowArrayList(arr2)
        For i As Integer = 0 To tg.hashTableTagName.Count + hashTableTagName2.Count
            flagKindFinished(i) = False
        Next
        While True

            ' arrTmp is a shallow Clone taken at the start of each pass; only its Count is used,
            ' to tell whether the pass removed anything.
            Dim arrTmp As ArrayList = arr2.Clone()
            Dim flagExit As Boolean = True
            ' A kind is marked finished only when FuncCheckIsThereKindsFromArrayList finds none of
            ' it left. Kinds that still exist but cannot be paired stay unfinished, so ending the
            ' loop relies on the count checks below.
            For i As Integer = 0 To tg.hashTableTagName.Count + 1 + hashTableTagName2.Count
                If flagKindFinished(i) = True Then
                    Continue For
                Else
                    flagExit = False
                End If
                Dim flagErr As Boolean = False
                If FuncCheckIsThereKindsFromArrayList(arr2, i, flagErr) = False And flagErr = False Then
                    flagKindFinished(i) = True
                ElseIf flagErr = True Then

                    FuncShowArrayList(arr2)
                    FuncShowArrayList2(arr2)
                    Return False
                End If
            Next
            If arr2.Count < 30 Then
                FuncShowArrayList(arr2)
            End If
            ' flagExit stays True only when every kind was already finished at the start of the
            ' pass.
            If flagExit = True Then Exit While
            ' When a pass removes nothing, pairs at the two ends are tried next, and a removal
            ' there starts another pass.
            If arrTmp.Count = arr2.Count Then
                FuncCheckIsThereKindsFromArrayList2(arr2)
                If arrTmp.Count <> arr2.Count Then
                    Continue While
                End If
            End If
            If arrTmp.Count = arr2.Count Then
                ' No progress at all: each remaining part is matched to its listStrRichTextBox
                ' entry by intNo and marked flagNoPairTag, and the loop ends.
                For i As Integer = 0 To arr2.Count - 1
                    Dim int1 As Integer = CType(arr2(i), ClassTag).intNo
                    For ii As Integer = 0 To listStrRichTextBox.Count - 1
                        If listStrRichTextBox(ii).intNo = int1 Then
                            listStrRichTextBox(ii).flagNoPairTag = True
                            Exit For
                        End If


                    Next
                Next
                Exit While
            End If

        End While
        If arr2.Count > 0 Then
            FuncShowArrayList(arr2)
            FuncShowArrayList2(arr2)
            Return False
        End If
        Return True
    End Function
#Region "開発基本計画"
    ''′xmlが正しいファイルであることが確定している（hrefの値は正しいものである）"　"ノードの値を出力するタグの場合"　(例：管理名：manage_name2、入出力区分：0（）、出力可否：0 ("0"か"1")、　タグタイプサンプル：XMLTAG1、MAXLen値：255、　MINLen値：0), (例：管理名：manage_name4、入出力区分：2（）、出力可否：1 ("0"か"1")、 "　タグタイプサンプル：XTAG21", "　MAXLen値：8000",　"　MINLen値：0),　(例：管理名：manage_name6、入出力区分：2（）、出力可否：0 ("0"か"1")、 "　タグタイプサンプル：XTAG21", "　MAXLen値：8000",　"　MINLen値：0)を使用したXMLタグ関数 FuncCheckTagByTag( arg1 As ）
    ''正しいタグの構造を作る
    '子タグまたはノードをリストに追加
    '＜タグ名 属性名="属性値"/＞ここのまとまりで作る（タグの入れ子構造になるよう作る）　（：「 属性名="属性値"/」の「/」があるバージョンである） -入力はタグを拾う　-型に合う　-１必須文字列が入っているか -「/」は取り除き後残りの文字列が正しいか​ --1.必須属性時記述があるか --2.属性名 --2.=("イコール")があるか   --3.=("イコール")の右は”（ダブルクオート）　'は（シングルクオート）であるとか　"は（ダブルクオート）であることかどうか   --4.属性値と２番目と３番目の引用符はタグに対して一致しているか   --5.属性の名前の後ろ”と2番目の引用符の間に空白しか入っていないことスペースや，タブや，改行のみが入っていることかどうか​ ---・それに基づき正しいタグの構造を作る
#End Region


    '' <summary>
    '' 正しいタグの構造を作る
    '' </summary>
    ''<param name="index">0</param>
    Public Function FuncCheckTagByTag(text As String, index As Integer) As Boolean
        '子タグまたはノードをリストに追加
        '＜タグ名 属性名="属性値"/＞ここのまとまりで作る（タグの入れ子構造になるよう作る）　（：「 属性名="属性値"/」の「/」があるバージョンである）
        '入力はタグを拾う　-型に合う 
        '-１必須文字列が入っているか 
        '-「/」は取り除き後残りの文字列が正しいか​
        '--1.必須属性時記述があるか
        '--2.属性名
        '--2.=("イコール")があるか 　
        '--3.=("イコール")の右は”（ダブルクオート）　'は（シングルクオート）であるとか　"は（ダブルクオート）であることかどうか 　
        '--4.属性値と２番目と３番目の引用符はタグに対して一致しているか 　
        '--5.属性の名前の後ろ”と2番目の引用符の間に空白しか入っていないことスペースや，タブや，改行のみが入っていることかどうか​
        '---・それに基づき正しいタグの構造を作る

        Dim str As String = text
        ' Returns False only when an exception reaches the Catch. An Exit While after a failed
        ' ClassTag call still returns True, and so does a failed consistency check, which instead
        ' adds a message to listErrorMessage. Each recorded part goes to both arrayCs and
        ' listStrRichTextBox, and jj numbers the parts of this call from 0 in reading order.
        ' FuncCheckConsistencyXML2 uses that intNo to find entries.
        Dim tg As New ClassTag
        Dim jj As Integer = 0
        ' stk holds tag names as strings, used only to label text parts; it is separate from the
        ' ClassTag stack in FuncCheckConsistencyXML2.
        Dim stk As New Stack(Of String)

        ' CRLF must be replaced before a lone CR: "a" CR LF "b" becomes "a" LF "b", while the
        ' reverse order would turn it into two LFs.
        str = str.Replace(vbCrLf, vbLf)
        str = str.Replace(vbCr, vbLf)

        Dim strToNewLine As String = "D3n22q9s8Ee3W"

        ' Every LF is then swapped for the strToNewLine marker, so the ClassTag parsers see a
        ' single line. Stored strWole and strErr text get LF back.
        str = str.Replace(vbLf, strToNewLine)


        Try
            While str.Length > 0
                If str.StartsWith(strToNewLine) Then
                    str = str.Remove(0, strToNewLine.Length)
                End If
                ' A leading whitespace character is handed to tg.FuncOneCharErase, and the loop
                ' ends if that returns False.
                If str.Length >= 1 AndAlso (Char.IsWhiteSpace(str(0)) Or str(0) = vbTab) Then
                    If tg.FuncOneCharErase(str) = False Then Exit While
                End If

                If str.StartsWith(strToNewLine) Then
                    str = str.Remove(0, strToNewLine.Length)
                End If
                If str.Length >= 1 AndAlso str(0) = "<" Then
                    Dim tg2 As New ClassTag
                    If tg2.FuncGetTagWhole(str) = False Then
                        Exit While
                    End If

                    tg2.strWole = tg2.strWole.Replace(strToNewLine, vbLf)
                    tg2.intNo = jj
                    jj += 1

                    arrayCs.Add(tg2)

                    listStrRichTextBox.Add(tg2)
                    ' A closing name pops stk only when it equals the top after dropping "/", and
                    ' an opening name is pushed. The full name is then pushed again in every case,
                    ' so the top is always the latest tag's name as written. After <a> the top is
                    ' "a"; after </a> it is "/a".
                    If stk.Count > 0 Then
                        Dim ss As String = tg2.strTagName
                        If ss(0) = "/" Then
                            ss = ss.Substring(1, ss.Length - 1)

                            If stk.Peek = ss Then
                                stk.Pop()
                            End If
                        Else
                            stk.Push(ss)

                        End If
                    Else
                        Dim ss As String = tg2.strTagName
                        If ss(0) <> "/" Then
                            stk.Push(ss)

                        End If

                    End If
                    stk.Push(tg2.strTagName)
                Else
                    '' 異常なstrからタグとして間違っていると思われるものを取り除く
                    If str.StartsWith(strToNewLine) Then
                        str = str.Remove(0, strToNewLine.Length)
                    End If
                    Dim tg2 As New ClassTag
                    If tg2.FuncGetErrorPart(str) = False Then
                        Exit While
                    End If
                    ' A part made only of the newline marker is dropped without taking a number.
                    If (tg2.strErr.Length = strToNewLine.Length AndAlso tg2.strErr = strToNewLine) Then
                        Continue While
                    End If

                    If ClassTag.FuncCheckPureString(tg2.strErr) Then
                        tg2.strErr = tg2.strErr.Replace(strToNewLine, vbLf)

                        ' flagBlank becomes True when the part has at least one character that is
                        ' not CR, LF, tab or whitespace. Whitespace-only text is therefore
                        ' dropped, and only text with visible characters is recorded.
                        Dim flagBlank As Boolean = False
                        For k As Integer = 0 To tg2.strErr.Length - 1

                            If tg2.strErr(k) <> vbCr AndAlso tg2.strErr(k) <> vbLf AndAlso tg2.strErr(k) <> vbTab AndAlso Char.IsWhiteSpace(tg2.strErr(k)) = False Then
                                flagBlank = True
                            End If
                        Next
                        If flagBlank AndAlso tg2.strErr.Length <> 0 Then
                            tg2.strErr = tg2.strErr.Replace(strToNewLine, vbLf)
                            ' Recorded text is kind 1 and takes its strTagName from stk.Peek, the
                            ' latest tag's name. If no tag has been read yet, Peek throws on the
                            ' empty stack and the Catch returns False.
                            tg2.intKinds = 1
                            tg2.csAttribute.flagCorrectPartsOrder = True
                            tg2.intNo = jj
                            tg2.strTagName = stk.Peek
                            tg2.FuncCheckTagContents()
                            jj += 1


                            arrayCs.Add(tg2)

                            listStrRichTextBox.Add(tg2)

                        End If
                    Else
                        ' Parts rejected by FuncCheckPureString get kind intKindsErrorMAX - 1,
                        ' which is 999999 with the default value. FuncCheckConsistencyXML2 skips
                        ' them, because that is at or above intKindsErrorMAX - 3.
                        tg2.intKinds = intKindsErrorMAX - 1
                        tg2.intNo = jj
                        jj += 1
                        tg2.listErrMessage.Add("  不明なエラーです")

                        arrayCs.Add(tg2)

                        listStrRichTextBox.Add(tg2)
                    End If
                End If

            End While


            Dim iiCount As Integer = 0
            For i As Integer = 0 To arrayCs.Count - 1
                If CType(arrayCs(i), ClassTag).intKinds <> intKindsErrorMAX - 1 Then
                    Select Case CType(arrayCs(i), ClassTag).intKinds
                        Case 0


                    End Select
                    If CType(arrayCs(i), ClassTag).csAttribute.flagCorrectPartsOrder = False Then iiCount += 1

                    For j As Integer = 0 To CType(arrayCs(i), ClassTag).csAttribute.listCsSetAttributeAndContent.Count - 1
                        If CType(arrayCs(i), ClassTag).csAttribute.listCsSetAttributeAndContent(j).listErrMessage IsNot Nothing Then
                            For ii As Integer = 0 To CType(arrayCs(i), ClassTag).csAttribute.listCsSetAttributeAndContent(j).listErrMessage.Count - 1
                                iiCount += 1
                            Next
                        End If
                    Next
                Else
                    iiCount += 1
                    For ii As Integer = 0 To CType(arrayCs(i), ClassTag).csAttribute.listParts.Count - 1

                    Next
                End If

            Next

            ' The stack check runs over the whole listStrRichTextBox, including any parts that
            ' were already in it before this call.
            If FuncCheckConsistencyXML2(listStrRichTextBox) = False Then
                listErrorMessage.Add("XMLファイルの整合性は正しくありません")
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
End Module
