' Checks an opened XML text against tag and attribute rules edited in the main window, and shows
' the result line by line. Form1_Load fills ListView1 and hashTagNameAndStAttribute from
' csTagList, and FuncSetTagList reads the same column positions back before each check, so both
' must agree: name in 1, no-elements mark in 2, empty-tag mark in 3, root mark in 4, and type
' through regex options in 5 to 10. A check clears the shared result lists, parses strText, then
' FuncShowResult builds each box's text in a StringBuilder with colour ranges and applies them in
' one pass. The comparer classes order ListView1 rows by a column.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text
Imports System.Windows.Forms

''' <summary>
''' The main window: the rule list (ListView1, with the selected rule's attributes in ListView2),
''' the viewer (RichTextBox1) and the messages (RichTextBox2).
''' </summary>
Public Class Form1

    ''' <summary>
    ''' The content types 0 to 7 that ClassTag and ClassSetAttributeAndContent check, by number.
    ''' </summary>
    Private ReadOnly strTypeNames() As String = {"特になし", "数値のみ", "アルファベット", "アルファベット大文字",
                                                 "アルファベット小文字", "全角文字列", "正規表現検索", "正規表現置換"}

    ''' <summary>
    ''' The number of a content type's name; a name that is not listed reads as 0, 特になし.
    ''' </summary>
    Public Function FuncConvertType(strType As String) As Integer
        ' Array.IndexOf gives -1 for a name not in the table, and Math.Max lifts it to 0. For
        ' example, "数値のみ" gives 1 and "abc" gives 0.
        Return Math.Max(Array.IndexOf(strTypeNames, strType), 0)
    End Function

    ''' <summary>
    ''' The number must be 0 to 7; any other index throws IndexOutOfRangeException.
    ''' </summary>
    Public Function FuncConvertType(intType As Integer) As String
        Return strTypeNames(intType)
    End Function

    ''' <summary>
    ''' Column 0 sorts by number, from the largest and from the smallest in turn.
    ''' </summary>
    Private flagSortDescending As Boolean = False

    ''' <summary>
    ''' Shows the rules in csTagList, ClassTagList's built-in ones, in ListView1 and
    ''' hashTagNameAndStAttribute, in the form that FuncSaveSettings reads and FuncLoadSettings
    ''' writes.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Rows are numbered 1, 2, 3… in the order the Hashtable enumerates, which is not the order
        ' the rules were added.
        For Each entry As DictionaryEntry In csTagList.hashTag
            Dim strTagName As String = entry.Key
            Dim csTag As ClassTagIncludeElements = entry.Value
            Dim item As ListViewItem = ListView1.Items.Add((ListView1.Items.Count + 1).ToString)
            item.SubItems.Add(strTagName.Replace(strEmptyTag, strEmptyTag2))
            ' The mark means the tag has no element rules, which is the inverse of
            ' flagYesNoElements; FuncSetTagList reads it back the same way.
            item.SubItems.Add(If(csTag.flagYesNoElements, "", "●"))
            ' Column 3 marks empty-tag rules, and FuncStoredTagName relies on it to turn the shown
            ' name back into the stored key.
            item.SubItems.Add(If(strTagName.Contains(strEmptyTag), "●", ""))
            ' The root column starts empty; a root mark set later in column 4 becomes
            ' strRootTagName in FuncSetTagList.
            item.SubItems.Add("")
            item.SubItems.Add(FuncConvertType(csTag.tagType))
            item.SubItems.Add(csTag.tagMaxLength.ToString)
            item.SubItems.Add(csTag.tagMinLength.ToString)
            item.SubItems.Add(csTag.tagStrMatch)
            item.SubItems.Add(csTag.tagStrReplace)
            item.SubItems.Add(csTag.tagRegexOptions.ToString)

            Dim listSt As New List(Of stAttribute)
            For Each entryElement As DictionaryEntry In csTag.hashTag
                Dim csElement As ClassTagElementsType = entryElement.Value
                Dim st As stAttribute = Nothing
                st.tagName = strTagName
                st.attributeName = csElement.strElementName
                st.intType = csElement.intType
                st.intMaxLen = csElement.intMaxLength
                st.intMinLen = csElement.intMinLength
                st.flagUpLowDifference = csElement.flagUpLowDifference
                st.intRadioButton = csElement.intRadioButton
                st.strMatch = csElement.strMatch
                st.strReplace = csElement.strReplace
                st.regexOptions = csElement.regexOptions
                listSt.Add(st)
            Next
            ' Add throws if the name is already present; keys taken from one Hashtable are
            ' distinct, so one load fills each name once.
            hashTagNameAndStAttribute.Add(strTagName, listSt)
        Next
    End Sub

    ''' <summary>
    ''' Lists the attribute rules of the selected tag in ListView2.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
        ' Clearing first leaves ListView2 empty when the selection is removed or the tag has no
        ' attribute list.
        ListView2.Items.Clear()
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        ' The dictionary is keyed by the stored name, so the displayed text must be converted back
        ' before the lookup.
        Dim strTagName As String = FuncStoredTagName(ListView1.SelectedItems(0))
        If Not hashTagNameAndStAttribute.ContainsKey(strTagName) Then Exit Sub
        For Each st As stAttribute In hashTagNameAndStAttribute(strTagName)
            ListView2.Items.Add(New ListViewItem(New String() {st.attributeName, FuncConvertType(st.intType),
                                                               st.intMaxLen.ToString, st.intMinLen.ToString,
                                                               If(st.flagUpLowDifference, "●", ""),
                                                               If(st.intRadioButton = 0, "一致", "不一致"),
                                                               st.strMatch, st.strReplace, st.regexOptions.ToString}))
        Next
    End Sub

    Private Sub ListView1_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Column 0 alternates: the first click orders from the largest number
        ' (ListViewItemComparerInt), the next from the smallest (ListViewItemComparer2Int).
        If e.Column = 0 Then
            flagSortDescending = Not flagSortDescending
            If flagSortDescending Then
                ListView1.ListViewItemSorter = New ListViewItemComparerInt(0)
            Else
                ListView1.ListViewItemSorter = New ListViewItemComparer2Int(0)
            End If
        Else
            ' Other columns are always ordered descending as text, so "9" comes before "10".
            ListView1.ListViewItemSorter = New ListViewItemComparer2(e.Column)
        End If
        ' Setting a sorter sorts the rows once. ClassSerialize.FuncLoadSettings sets rows by index
        ' right after adding them, so no sorter stays set.
        ListView1.ListViewItemSorter = Nothing
    End Sub

    Private Sub 設定の保存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 設定の保存ToolStripMenuItem.Click
        ClassSerialize.FuncSaveSettings()
    End Sub

    Private Sub 設定の読込ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 設定の読込ToolStripMenuItem.Click
        ClassSerialize.FuncLoadSettings()
    End Sub

    ''' <summary>
    ''' The text of the opened file, which the next check reads.
    ''' </summary>
    Public strText As String = ""

    Private Sub 開くToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 開くToolStripMenuItem.Click
        Dim ofd As New OpenFileDialog
        ofd.Filter = "XMLファイル(*.xml;)|*.xml;|すべてのファイル(*.*)|*.*"
        If ofd.ShowDialog() <> DialogResult.OK Then Exit Sub

        Dim bytes() As Byte = System.IO.File.ReadAllBytes(ofd.FileName)
        ' A byte order mark is tried first, then ClassEncoding.GetCode, and UTF-8 only when both
        ' give Nothing.
        Dim enc As Encoding = ClassEncoding.DetectEncodingFromBOM(bytes)
        If enc Is Nothing Then enc = ClassEncoding.GetCode(bytes)
        If enc Is Nothing Then enc = Encoding.UTF8
        ' GetString keeps a byte order mark as U+FEFF, which LoadXml would reject.
        strText = enc.GetString(bytes).TrimStart(ChrW(&HFEFF))
        ' The search dialog works on the previous viewer text, so it is closed when new text is
        ' loaded.
        If Form2.frm2Open Then Form2.FuncForm2Close()
        RichTextBox1.Text = strText
    End Sub

    Private Sub チェックToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles チェックToolStripMenuItem.Click
        ' The search dialog's snapshot of the viewer would be stale after the check.
        If Form2.frm2Open Then Form2.FuncForm2Close()

        ' These lists and flags are shared with the checking code and are appended to during a
        ' run, so they are emptied so that results from the previous check do not accumulate.
        arrayCs.Clear()
        listStrRichTextBox.Clear()
        listErrorMessage.Clear()
        hashTableTagName2.Clear()
        flagRootError = False
        ' FuncShowResult keeps whatever is in RichTextBox2 when it starts, so the old messages
        ' must be removed before the check writes new ones.
        RichTextBox2.Clear()

        ' ClassTag's constructor reads csTagList, so the rules are put in force before the parse.
        FuncSetTagList()
        ' FuncCheckTagByTag runs only when FuncCheckWithXmlDocument returns False.
        If Not FuncCheckWithXmlDocument(strText, 0) Then
            FuncCheckTagByTag(strText, 0)
        End If
        FuncShowResult()
    End Sub

    ''' <summary>
    ''' The name a row of ListView1 is stored under: strEmptyTag2 reads as strEmptyTag on
    ''' empty-tag rows, as ClassSerialize.FuncSaveSettings saves it.
    ''' </summary>
    Private Function FuncStoredTagName(item As ListViewItem) As String
        ' Only rows marked as empty tags are converted, so a normal tag whose name happens to
        ' contain strEmptyTag2 keeps it.
        If item.SubItems(3).Text = "●" Then
            Return item.SubItems(1).Text.Replace(strEmptyTag2, strEmptyTag)
        End If
        Return item.SubItems(1).Text
    End Function

    ''' <summary>
    ''' Rebuilds csTagList.hashTag from ListView1 and hashTagNameAndStAttribute, and takes the
    ''' root rule's name into strRootTagName.
    ''' </summary>
    Private Sub FuncSetTagList()
        ' The table is rebuilt from scratch so that rules deleted from the list no longer apply;
        ' with no root mark in any row, strRootTagName stays "".
        csTagList.hashTag.Clear()
        strRootTagName = ""
        For Each item As ListViewItem In ListView1.Items
            Dim csTag As New ClassTagIncludeElements
            csTag.strTagName = FuncStoredTagName(item)
            csTag.flagYesNoElements = item.SubItems(2).Text <> "●"
            csTag.tagType = FuncConvertType(item.SubItems(5).Text)
            ' Val reads non-numeric text as 0, so a blank length cell becomes 0.
            csTag.tagMaxLength = Val(item.SubItems(6).Text)
            csTag.tagMinLength = Val(item.SubItems(7).Text)
            csTag.tagStrMatch = item.SubItems(8).Text
            csTag.tagStrReplace = item.SubItems(9).Text
            ' If the text is not a RegexOptions name, TryParse leaves tagRegexOptions at its
            ' default, RegexOptions.None.
            [Enum].TryParse(item.SubItems(10).Text, csTag.tagRegexOptions)
            If hashTagNameAndStAttribute.ContainsKey(csTag.strTagName) Then
                For Each st As stAttribute In hashTagNameAndStAttribute(csTag.strTagName)
                    Dim csElement As New ClassTagElementsType
                    csElement.strTagName = csTag.strTagName
                    csElement.strElementName = st.attributeName
                    csElement.intType = st.intType
                    csElement.intMaxLength = st.intMaxLen
                    csElement.intMinLength = st.intMinLen
                    csElement.flagUpLowDifference = st.flagUpLowDifference
                    csElement.intRadioButton = st.intRadioButton
                    csElement.strMatch = st.strMatch
                    csElement.strReplace = st.strReplace
                    csElement.regexOptions = st.regexOptions
                    ' Assigning by key rather than with Add means a later attribute with the same
                    ' name replaces the earlier one instead of throwing.
                    csTag.hashTag(csElement.strElementName) = csElement
                Next
            End If
            ' Likewise, a later row with the same stored name replaces the earlier rule.
            csTagList.hashTag(csTag.strTagName) = csTag
            ' When several rows carry the root mark, the last one in list order wins.
            If item.SubItems(4).Text = "●" Then strRootTagName = csTag.strTagName
        Next
    End Sub

    ''' <summary>
    ''' Shows the search dialog, modeless, as the default instance that Form2.FuncForm2Close
    ''' closes; an open one comes to the front instead.
    ''' </summary>
    Private Sub 検索ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 検索ToolStripMenuItem.Click
        If Form2.frm2Open Then
            Form2.Activate()
        Else
            Form2.Show(Me)
        End If
    End Sub

    Private Sub バージョン情報ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles バージョン情報ToolStripMenuItem.Click
        frmVersion.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Shows each record of listStrRichTextBox on a line of RichTextBox1, after its line number
    ''' in 5 digits and a space, red for an error and blue for a replacement, and lists the
    ''' messages in RichTextBox2 after what FuncCheckWithXmlDocument wrote there.
    ''' </summary>
    Private Sub FuncShowResult()
        Dim cls1 As New classRichTextBox1
        Dim cls2 As New classRichTextBox2
        ' Line breaks are reduced to LF because each colour range is an offset into this builder,
        ' and the RichTextBox counts a line break as one character; CRLF would shift every later
        ' range.
        cls2.RichTextBox2.Append(RichTextBox2.Text.Replace(vbCrLf, vbLf))
        For Each tg As ClassTag In listStrRichTextBox
            cls1.idx += 1
            ' idx counts the records, so the 12th record is shown as "00012".
            Dim strNo As String = cls1.idx.ToString("00000")
            Dim colorLine As Color = Color.Black
            If tg.flagNoPairTag OrElse tg.flagContentsError OrElse tg.flagTagNameError _
                OrElse tg.csAttribute.flagContentsError OrElse tg.csAttribute.flagDoubleRegister _
                OrElse Not tg.csAttribute.flagCorrectPartsOrder OrElse tg.intKinds = intKindsErrorMAX - 1 Then
                colorLine = Color.Red
            ElseIf tg.flagReplace OrElse tg.csAttribute.flagReplace Then
                colorLine = Color.Blue
            End If
            ' strErr is shown only when strWole is null or empty.
            FuncAddLine(cls1.RichTextBox1, cls1.lst, strNo & " ", If(String.IsNullOrEmpty(tg.strWole), tg.strErr, tg.strWole), colorLine)

            ' The copy keeps the tag's own message list unchanged when attribute messages and the
            ' two extra messages are added.
            Dim listMessage As New List(Of String)(tg.listErrMessage)
            For Each csSet As ClassSetAttributeAndContent In tg.csAttribute.listCsSetAttributeAndContent
                listMessage.AddRange(csSet.listErrMessage)
            Next
            If tg.flagNoPairTag Then
                listMessage.Add("  タグ「" & tg.strTagName & "」に対になるタグがありません")
            End If
            If Not tg.csAttribute.flagCorrectPartsOrder Then
                listMessage.Add("  タグ「" & tg.strTagName & "」の属性の並び（属性名=""値""）が正しくありません")
            End If
            For Each strMessage As String In listMessage
                ' Messages take the colour of their record's line, so a message under a black line
                ' stays black.
                FuncAddLine(cls2.RichTextBox2, cls2.lst, strNo & "行目", strMessage.Replace(strEmptyTag, strEmptyTag2), colorLine)
            Next
        Next
        ' Messages that belong to no record follow all record messages and are always red.
        For Each strMessage As String In listErrorMessage
            FuncAddLine(cls2.RichTextBox2, cls2.lst, "", strMessage, Color.Red)
        Next
        If flagRootError Then
            FuncAddLine(cls2.RichTextBox2, cls2.lst, "", "ルートタグが「" & strRootTagName.Replace(strEmptyTag, strEmptyTag2) & "」ではありません", Color.Red)
        End If
        ' The builder also holds the text FuncCheckWithXmlDocument left in RichTextBox2, so the
        ' no-error line appears only when that text was empty too.
        If cls2.RichTextBox2.Length = 0 Then
            FuncAddLine(cls2.RichTextBox2, cls2.lst, "", "エラーは見つかりませんでした", Color.Black)
        End If

        FuncSetText(RichTextBox1, cls1.RichTextBox1, cls1.lst)
        FuncSetText(RichTextBox2, cls2.RichTextBox2, cls2.lst)
    End Sub

    ''' <summary>
    ''' Adds strHead and strLine as one line to sb, with a range in colorLine over strLine unless
    ''' it is black.
    ''' </summary>
    Private Sub FuncAddLine(sb As StringBuilder, lst As List(Of classRichTextBox1Rtf), strHead As String, strLine As String, colorLine As Color)
        ' Black is the box's default colour, so no range is recorded for it.
        If colorLine <> Color.Black Then
            Dim rtf As New classRichTextBox1Rtf
            ' The range starts after the head. For example, with 20 characters already in sb and
            ' head "00001 ", "abc" is coloured from 26 for 3 characters; sb then grows to 30 with
            ' the LF.
            rtf.intStart = sb.Length + strHead.Length
            rtf.intLength = strLine.Length
            rtf.color = colorLine
            lst.Add(rtf)
        End If
        sb.Append(strHead).Append(strLine).Append(vbLf)
    End Sub

    Private Sub FuncSetText(rtb As RichTextBox, sb As StringBuilder, lst As List(Of classRichTextBox1Rtf))
        ' The whole text is set once, then coloured, because setting Text again would discard the
        ' colours.
        rtb.Text = sb.ToString()
        For Each rtf As classRichTextBox1Rtf In lst
            rtb.Select(rtf.intStart, rtf.intLength)
            rtb.SelectionColor = rtf.color
        Next
        ' Clearing the selection puts the caret at the start and leaves no coloured text selected.
        rtb.Select(0, 0)
    End Sub
End Class

Public Class ListViewItemComparer2
    Implements IComparer
    Private _column As Integer
    Public Sub New(ByVal col As Integer)
        _column = col
    End Sub
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim item1 As ListViewItem = CType(x, ListViewItem)
        Dim item2 As ListViewItem = CType(y, ListViewItem)
        ' The arguments are swapped, so String.Compare's culture-sensitive order is reversed and
        ' rows come out descending.
        Return String.Compare(item2.SubItems(_column).Text, item1.SubItems(_column).Text)
    End Function
End Class

#Region " Custom sorting of a column in a ListView (Integer) "

Public Class ListViewItemComparerInt
    Implements IComparer
    Private _column As Integer
    Public Sub New(ByVal col As Integer)
        _column = col
    End Sub
    Public Function Compare(ByVal x As Object, ByVal y As Object) _
    As Integer Implements System.Collections.IComparer.Compare
        Dim returnVal As Integer
        Dim item1 As ListViewItem = CType(x, ListViewItem)
        Dim item2 As ListViewItem = CType(y, ListViewItem)
        ' Column text must parse as an Integer or Integer.Parse throws; column 0 holds row numbers
        ' written by Form1_Load. A larger value returns -1, so larger numbers come first.
        If Integer.Parse(item1.SubItems(_column).Text) > Integer.Parse(item2.SubItems(_column).Text) Then
            returnVal = -1
        ElseIf Integer.Parse(item1.SubItems(_column).Text) < Integer.Parse(item2.SubItems(_column).Text) Then
            returnVal = 1
        Else
            returnVal = 0
        End If
        Return returnVal
    End Function
End Class

#End Region

#Region " Custom sorting in reverse of a column in a ListView (Integer) "

Public Class ListViewItemComparer2Int
    Implements IComparer
    Private _column As Integer
    Public Sub New(ByVal col As Integer)
        _column = col
    End Sub
    Public Function Compare(ByVal x As Object, ByVal y As Object) _
    As Integer Implements System.Collections.IComparer.Compare
        Dim returnVal As Integer
        Dim item1 As ListViewItem = CType(x, ListViewItem)
        Dim item2 As ListViewItem = CType(y, ListViewItem)
        ' A larger value returns 1, so smaller numbers come first.
        If Integer.Parse(item1.SubItems(_column).Text) > Integer.Parse(item2.SubItems(_column).Text) Then
            returnVal = 1
        ElseIf Integer.Parse(item1.SubItems(_column).Text) < Integer.Parse(item2.SubItems(_column).Text) Then
            returnVal = -1
        Else
            returnVal = 0
        End If
        Return returnVal
    End Function
End Class

#End Region

#Region "classRichTextBox"

''' <summary>
''' One colour range, as an offset and length into the text of a StringBuilder, later applied by
''' FuncSetText.
''' </summary>
Public Class classRichTextBox1Rtf
    Public intStart As Integer
    Public intLength As Integer
    Public color As Color
End Class

Public Class classRichTextBox1
    ''' <summary>
    ''' Text for the viewer, built line by line by FuncAddLine and assigned to RichTextBox1 in one
    ''' step.
    ''' </summary>
    Public RichTextBox1 As New StringBuilder
    Public lst As New List(Of classRichTextBox1Rtf)
    ''' <summary>
    ''' Running record number, used in FuncShowResult for the five-digit line prefix.
    ''' </summary>
    Public idx As Integer
End Class

Public Class classRichTextBox2
    ''' <summary>
    ''' Text for the message box. It starts with what the box already held, and its ranges go in
    ''' lst.
    ''' </summary>
    Public RichTextBox2 As New StringBuilder
    Public lst As New List(Of classRichTextBox1Rtf)
    Public idx As Integer
End Class

#End Region
