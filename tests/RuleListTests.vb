Imports System.Reflection
Imports System.Text.RegularExpressions

Public Class RuleListTests

    ''' <summary>
    ''' The rows of ListView1 (or ListView2), their columns joined by "|", from column 1 on when
    ''' the row number is left out.
    ''' </summary>
    Private Function Rows(lv As ListView, Optional intFirstColumn As Integer = 0) As String()
        ' Skip(intFirstColumn) drops leading columns; passing 1 leaves out the row number, so rows
        ' compare equal even when renumbered.
        Return lv.Items.Cast(Of ListViewItem).Select(Function(item) String.Join("|", item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(intFirstColumn).Select(Function(si) si.Text))).ToArray()
    End Function

    ''' <summary>
    ''' Every attribute rule in hashTagNameAndStAttribute, one a line, ordered by tag.
    ''' </summary>
    Private Function Attributes() As String()
        ' Keys are sorted ordinally so the output does not depend on table order. Each line starts
        ' with the key, then the stAttribute fields, and regexOptions is joined through its enum
        ' text, which for several flags reads "IgnoreCase, Multiline".
        Return hashTagNameAndStAttribute.Keys.Cast(Of String).OrderBy(Function(k) k, StringComparer.Ordinal).SelectMany(
            Function(k) CType(hashTagNameAndStAttribute(k), List(Of stAttribute)).Select(
                Function(st) String.Join("|", k, st.tagName, st.attributeName, st.intType, st.intMaxLen, st.intMinLen, st.flagUpLowDifference,
                                         st.intRadioButton, st.strMatch, st.strReplace, st.regexOptions))).ToArray()
    End Function

    Private Function Save(frm As Form1) As String
        ' A Guid name gives every save its own temporary file, so one saved file can be reloaded
        ' after others are written.
        Dim strPath As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        ' AnswerFileDialog gets the path before PerformClick, so it is ready when the menu item
        ' runs.
        AnswerFileDialog(strPath)
        frm.設定の保存ToolStripMenuItem.PerformClick()
        Return strPath
    End Function

    Private Sub Load(frm As Form1, strPath As String)
        AnswerFileDialog(strPath)
        frm.設定の読込ToolStripMenuItem.PerformClick()
    End Sub

    <Fact>
    Public Sub StartShowsTheBuiltInRules()
        Dim strRows As String() = Run(Function(frm) Rows(frm.ListView1, 1))
        ' Columns after the name are the empty flag, empty-node flag, root flag, type, maximum,
        ' minimum, match, replace and options. TreeView carries the empty flag, which is why its
        ' attribute list below is empty.
        Assert.Equal({"TreeView|●|||特になし|0|0|||None", "node||||特になし|0|0|||None", "node（空タグ）||●||特になし|0|0|||None"},
                     strRows.OrderBy(Function(r) r, StringComparer.Ordinal))
        Assert.Empty(CType(hashTagNameAndStAttribute("TreeView"), List(Of stAttribute)))
        Assert.Equal(5, CType(hashTagNameAndStAttribute("node"), List(Of stAttribute)).Count)
        Assert.Contains("node369867934|node369867934|imageindex|1|2|1|False|0|||None", Attributes())
    End Sub

    <Fact>
    Public Sub SelectingARuleListsItsAttributes()
        Dim strRows As String()() = Run(Function(frm)
                                            Dim items = frm.ListView1.Items.Cast(Of ListViewItem)
                                            ' Selecting a row refills ListView2 with that rule's
                                            ' attributes, so each Rows call reads the list for the
                                            ' row just selected.
                                            items.First(Function(item) item.SubItems(1).Text = "node（空タグ）").Selected = True
                                            Dim strEmptyNode As String() = Rows(frm.ListView2)
                                            items.First(Function(item) item.SubItems(1).Text = "TreeView").Selected = True
                                            Return {strEmptyNode, Rows(frm.ListView2)}
                                        End Function)
        Assert.Equal(4, strRows(0).Length)
        Assert.Contains("imageindex|数値のみ|2|1||一致|||None", strRows(0))
        Assert.Empty(strRows(1))
    End Sub

    <Fact>
    Public Sub AColumnHeaderClickSortsTheRules()
        ' OnColumnClick is protected, so reflection raises ColumnClick the way a header click
        ' would.
        Dim onColumnClick As MethodInfo = GetType(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim strOrders As String()() = Run(Function(frm)
                                              Dim listOrder As New List(Of String())
                                              ' Column 0 is clicked twice, first giving descending
                                              ' row numbers, then ascending; column 1 is clicked
                                              ' last.
                                              For Each intColumn As Integer In {0, 0, 1}
                                                  onColumnClick.Invoke(frm.ListView1, {New ColumnClickEventArgs(intColumn)})
                                                  listOrder.Add(frm.ListView1.Items.Cast(Of ListViewItem).Select(Function(item) item.SubItems(intColumn).Text).ToArray())
                                              Next
                                              ' No sorter is left on ListView1 after sorting.
                                              Assert.Null(frm.ListView1.ListViewItemSorter)
                                              Return listOrder.ToArray()
                                          End Function)
        Assert.Equal({"3", "2", "1"}, strOrders(0))
        Assert.Equal({"1", "2", "3"}, strOrders(1))
        Assert.Equal({"TreeView", "node（空タグ）", "node"}, strOrders(2))
        ' For column 1, itemA holds "5" and itemB "3": ListViewItemComparerInt returns -1, putting
        ' 5 first, and ListViewItemComparer2Int returns 1, putting 3 first.
        Dim itemA As New ListViewItem({"1", "5"}), itemB As New ListViewItem({"2", "3"})
        Assert.Equal(-1, New ListViewItemComparerInt(1).Compare(itemA, itemB))
        Assert.Equal(1, New ListViewItemComparer2Int(1).Compare(itemA, itemB))
    End Sub

    <Fact>
    Public Sub SavedRulesLoadBackTheSame()
        Dim strResults As String()() = Run(Function(frm)
                                               ' The untouched rules are saved first so they can be
                                               ' loaded back at the end and leave the shared table
                                               ' as it was.
                                               Dim strOriginal As String = Save(frm)
                                               Dim listSt As List(Of stAttribute) = hashTagNameAndStAttribute("node")
                                               Dim st As stAttribute = listSt(0)
                                               ' stAttribute is a structure, so the copy is changed
                                               ' and written back into the list.
                                               st.regexOptions = RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.Singleline Or RegexOptions.CultureInvariant
                                               listSt(0) = st
                                               Dim strBefore As String() = Rows(frm.ListView1, 1).Concat(Attributes()).ToArray()
                                               ' Saving writes the four options as names and
                                               ' loading finds them again with Contains, so the
                                               ' before and after snapshots must match.
                                               Load(frm, Save(frm))
                                               Dim strAfter As String() = Rows(frm.ListView1, 1).Concat(Attributes()).ToArray()
                                               Load(frm, strOriginal)
                                               Return {strBefore, strAfter, Rows(frm.ListView1, 1).Concat(Attributes()).ToArray()}
                                           End Function)
        Assert.Equal(strResults(0), strResults(1))
        Assert.Contains("|IgnoreCase, Multiline, Singleline, CultureInvariant", String.Join(vbLf, strResults(1)))
        ' After the original file is reloaded, no IgnoreCase remains, which shows the reload
        ' replaced the changed rule.
        Assert.DoesNotContain("|IgnoreCase", String.Join(vbLf, strResults(2)))
    End Sub

    <Fact>
    Public Sub ALoadedRootRuleChangesWhatACheckReports()
        Dim strOriginal As String = Run(Function(frm) Save(frm))
        Dim doc As New Xml.XmlDocument
        doc.Load(strOriginal)
        ' The XPath picks the saved entry whose TagName is node; "true" is the text XmlSerializer
        ' writes for a true Boolean, so the edited file loads with the root flag set.
        doc.SelectSingleNode("//ClassSaveXML[TagName='node']/flagRoot").InnerText = "true"
        Dim strRootRule As String = NewFile(doc.OuterXml)
        Run(Sub(frm) Load(frm, strRootRule))
        Dim strMessages As String = OpenAndCheck(NewFile("<TreeView><node text=""a""/></TreeView>"))(1)
        ' The original rules are reloaded before any assertion runs, so a failed check still
        ' leaves the shared rules restored.
        Run(Sub(frm) Load(frm, strOriginal))
        Assert.Equal("ルートタグが「node」ではありません" & vbLf, strMessages)
        ' With the original rules, which set no root flag, a file rooted at node passes.
        Assert.Equal("エラーは見つかりませんでした" & vbLf, OpenAndCheck(NewFile("<node text=""a""></node>"))(1))
    End Sub
End Class
