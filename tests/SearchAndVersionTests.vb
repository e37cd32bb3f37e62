Imports System.Reflection

Public Class SearchAndVersionTests

    ''' <summary>
    ''' Holds four lines joined by line feeds; ignoring case, "node" occurs five times (once as
    ''' "Node") and "text" three times, and the expected counts below rely on this.
    ''' </summary>
    Private Const strXml As String = "<TreeView>" & vbLf & "<node text=""a""><node text=""Node b""/></node>" & vbLf & "<node text=""c""/>" & vbLf & "</TreeView>"

    ''' <summary>
    ''' Opens the search dialog with the main window's command. The viewer shows strXml, checked,
    ''' as "00001 &lt;TreeView&gt;", "00002 &lt;node text=""a""&gt;", "00003 &lt;node text=""Node b"" /&gt;",
    ''' "00004 &lt;/node&gt;", "00005 &lt;node text=""c"" /&gt;", "00006 &lt;/TreeView&gt;".
    ''' </summary>
    Private Function OpenSearch(frm As Form1) As Form2
        frm.検索ToolStripMenuItem.PerformClick()
        ' Single fails the test if the command opened no search dialog, or more than one.
        Return Application.OpenForms.OfType(Of Form2).Single()
    End Function

    Private Function Search(frm2 As Form2, strTerm As String) As String
        frm2.ComboBox1.Text = strTerm
        frm2.Button1.PerformClick()
        ' Joins the count message and the position into one string, such as "5件見つかりました 1/5"; an
        ' empty term leaves the message empty and gives " 0/0".
        Return frm2.Label1.Text & " " & frm2.Label2.Text
    End Function

    <Fact>
    Public Sub SearchFindsMatchesAndMovesThroughThem()
        OpenAndCheck(NewFile(strXml))
        Dim strSteps As String() = Run(Function(frm)
                                           Dim frm2 As Form2 = OpenSearch(frm)
                                           Dim listStep As New List(Of String)
                                           listStep.Add(Search(frm2, ""))
                                           listStep.Add(Search(frm2, "node"))
                                           ' In the checked viewer, the five hits start at 24, 46,
                                           ' 57, 76 and 89. Three clicks of Button3 step forward
                                           ' to 4/5, Button2 steps back to 3/5, Button5 jumps to
                                           ' the last hit and Button4 to the first.
                                           For Each btn As Button In {frm2.Button3, frm2.Button3, frm2.Button3, frm2.Button2, frm2.Button5, frm2.Button4}
                                               btn.PerformClick()
                                               ' The four characters at the caret prove that the
                                               ' hit is selected; the step to 57 must show "Node".
                                               listStep.Add(frm2.Label2.Text & " " & frm.RichTextBox1.SelectionStart & " " & frm.RichTextBox1.Text.Substring(frm.RichTextBox1.SelectionStart, 4))
                                           Next
                                           frm.検索ToolStripMenuItem.PerformClick()
                                           ' Running the search command again while the dialog is
                                           ' open must not open a second one.
                                           listStep.Add(Application.OpenForms.OfType(Of Form2).Count().ToString & " " & frm2.Icon.Width)
                                           frm.チェックToolStripMenuItem.PerformClick()
                                           ' After the check command, the shared Form2.frm2Open
                                           ' flag is expected to be False.
                                           listStep.Add(Form2.frm2Open.ToString)
                                           Return listStep.ToArray()
                                       End Function)
        Assert.Equal({" 0/0", "5件見つかりました 1/5", "2/5 46 node", "3/5 57 Node", "4/5 76 node", "3/5 57 Node", "5/5 89 node", "1/5 24 node"},
                     strSteps.Take(8))
        Assert.Equal({"1 16", "False"}, strSteps.Skip(8))
    End Sub

    <Fact>
    Public Sub SearchBranches()
        OpenAndCheck(NewFile(strXml))
        ' OnDropDown and OnKeyDown are protected, so they are reached through reflection to raise
        ' the events as user input would.
        Dim onDropDown As MethodInfo = GetType(ComboBox).GetMethod("OnDropDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim onKeyDown As MethodInfo = GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim strResults As String() = Run(Function(frm)
                                             Dim frm2 As Form2 = OpenSearch(frm)
                                             Dim listResult As New List(Of String)
                                             frm2.CheckBox1.Checked = True
                                             ' With CheckBox1 checked, only the capitalised "Node
                                             ' b" matches.
                                             listResult.Add(Search(frm2, "Node"))
                                             frm2.CheckBox1.Checked = False
                                             ' The fourth viewer line, "00004 </node>", starts at
                                             ' 68, so the caret goes to 76, where its "node"
                                             ' starts.
                                             frm.RichTextBox1.SelectionStart = frm.RichTextBox1.GetFirstCharIndexFromLine(3) + 8
                                             frm2.CheckBox2.Checked = True
                                             ' With CheckBox2 checked, the hits at 76 and 89 give
                                             ' 2. The search therefore starts at the caret and
                                             ' counts a hit that begins there.
                                             listResult.Add(Search(frm2, "node"))
                                             frm2.CheckBox2.Checked = False
                                             frm2.ComboBox1.Text = "text"
                                             ' Pressing Enter in the combo box runs the search as
                                             ' Button1 does; "text" gives three hits.
                                             onKeyDown.Invoke(frm2.ComboBox1, {New KeyEventArgs(Keys.Enter)})
                                             listResult.Add(frm2.Label1.Text)
                                             onDropDown.Invoke(frm2.ComboBox1, {EventArgs.Empty})
                                             ' The first three entries are the latest terms,
                                             ' newest first, with "node" and "Node" kept apart.
                                             listResult.Add(frm2.ComboBox1.Items(0) & " " & frm2.ComboBox1.Items(1) & " " & frm2.ComboBox1.Items(2))
                                             ' Index 51 is the "t" of "text" on the third viewer
                                             ' line. The hit is painted yellow while the dialog is
                                             ' open and loses that colour once the dialog closes.
                                             frm.RichTextBox1.Select(51, 1)
                                             listResult.Add((frm.RichTextBox1.SelectionColor.ToArgb() = Color.Yellow.ToArgb()).ToString)
                                             frm2.Close()
                                             frm.RichTextBox1.Select(51, 1)
                                             listResult.Add((frm.RichTextBox1.SelectionColor.ToArgb() = Color.Yellow.ToArgb()).ToString)
                                             Return listResult.ToArray()
                                         End Function)
        Assert.Equal({"1件見つかりました 1/1", "2件見つかりました 1/2", "3件見つかりました", "text node Node", "True", "False"}, strResults)
    End Sub

    <Fact>
    Public Sub OpeningAFileClosesTheSearchAndShowsTheNewFile()
        OpenAndCheck(NewFile(strXml))
        Dim strNew As String = "<TreeView>" & vbLf & "<node text=""new""/>" & vbLf & "</TreeView>"
        Dim strPath As String = NewFile(strNew)
        Dim strShown As String() = Run(Function(frm)
                                           OpenSearch(frm)
                                           AnswerFileDialog(strPath)
                                           ' Opening another file closes the search dialog, and
                                           ' the viewer shows the new, unchecked file as written,
                                           ' without line numbers.
                                           frm.開くToolStripMenuItem.PerformClick()
                                           Return {Application.OpenForms.OfType(Of Form2).Count().ToString, frm.RichTextBox1.Text}
                                       End Function)
        Assert.Equal({"0", strNew}, strShown)
    End Sub

    <Fact>
    Public Sub VersionInformationShowsTheProductAndVersion()
        Dim strTexts As String() = Run(Function(frm)
                                           Dim strShown As String() = Nothing
                                           ' The version dialog is modal, so Answer is set up
                                           ' before the menu click, and its callback reads the
                                           ' dialog while that click waits. Button1 has to dismiss
                                           ' the dialog for the click to return.
                                           Answer(Sub(dlg)
                                                      Dim frmV As frmVersion = dlg
                                                      strShown = {frmV.Text, frmV.Label1.Text, frmV.Label2.Text, frmV.PictureBox1.Image.Width.ToString, frmV.Icon.Width.ToString}
                                                      frmV.Button1.PerformClick()
                                                  End Sub)
                                           frm.バージョン情報ToolStripMenuItem.PerformClick()
                                           Return strShown
                                       End Function)
        Assert.Equal({"XMLタグチェッカー のバージョン情報", "XMLタグチェッカー", "Version 1.0.0", "70", "16"}, strTexts)
    End Sub
End Class
