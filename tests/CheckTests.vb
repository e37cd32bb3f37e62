''' <summary>
''' Drives the form end to end: each test writes a file, opens and checks it, then compares
''' result(0), the listing with five-digit line numbers, and result(1), the messages. ColorAt
''' selects the first character of the first match and reads the colour RichTextBox1 gives that tag.
''' </summary>
Public Class CheckTests

    Private Function ColorAt(strFind As String) As Color
        Return Run(Function(frm)
                       frm.RichTextBox1.Select(frm.RichTextBox1.Text.IndexOf(strFind), 1)
                       Return frm.RichTextBox1.SelectionColor
                   End Function)
    End Function

    <Fact>
    Public Sub CheckOfAWellFormedFileMarksAFaultyAttributeValue()
        ' The file uses vbCrLf and writes the inner node with "/>", yet the listing ends lines
        ' with vbLf and shows " />", so result(0) is the reformatted document rather than the raw
        ' text.
        Dim result = OpenAndCheck(NewFile("<TreeView>" & vbCrLf & "<node text=""a"" imageindex=""12345""><node text=""b"" imageindex=""1""/></node>" & vbCrLf & "</TreeView>"))
        Assert.Equal("00001 <TreeView>" & vbLf & "00002 <node text=""a"" imageindex=""12345"">" & vbLf &
                     "00003 <node text=""b"" imageindex=""1"" />" & vbLf & "00004 </node>" & vbLf & "00005 </TreeView>" & vbLf, result(0))
        Assert.Equal("00002行目  タグ名「node」の属性「imageindex」の設定値が3より大きいです" & vbLf, result(1))
        Assert.Equal(Color.Red, ColorAt("<node text=""a"""))
        Assert.NotEqual(Color.Red, ColorAt("<node text=""b"""))
    End Sub

    <Fact>
    Public Sub CheckOfAMalformedFileShowsTheUnpairedTag()
        Dim result = OpenAndCheck(NewFile("<TreeView>" & vbLf & "<node text=""a"">" & vbLf & "<node text=""b"">" & vbLf & "</node>" & vbLf & "</TreeView>"))
        Assert.StartsWith("00001 <TreeView>" & vbLf & "00002 <node text=""a"">" & vbLf, result(0))
        Dim lines As String() = result(1).Split(vbLf)
        Assert.StartsWith("XMLファイルの読み込みに失敗しました。", lines(0))
        Assert.Equal("00002行目  タグ「node」に対になるタグがありません", lines(1))
        Assert.Equal("XMLファイルの整合性は正しくありません", lines(2))
        Assert.Equal(Color.Red, ColorAt("<node text=""a"""))
    End Sub

    <Fact>
    Public Sub OpenDecodesShiftJisAndDropsAByteOrderMark()
        Dim strXml As String = "<TreeView><node text=""日本語のテキスト""/></TreeView>"
        ' The same text is written as Shift-JIS, then as UTF-16 big-endian without and with a byte
        ' order mark, and strText must equal it each time, so no mark stays in the text.
        OpenAndCheck(NewFile(strXml, Text.Encoding.GetEncoding(932)))
        Assert.Equal(strXml, Run(Function(frm) frm.strText))
        OpenAndCheck(NewFile(strXml, New Text.UnicodeEncoding(True, False)))
        Assert.Equal(strXml, Run(Function(frm) frm.strText))
        Dim result = OpenAndCheck(NewFile(strXml, New Text.UnicodeEncoding(True, True)))
        Assert.Equal(strXml, Run(Function(frm) frm.strText))
        Assert.Equal("エラーは見つかりませんでした" & vbLf, result(1))
    End Sub
End Class
