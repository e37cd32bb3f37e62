''' <summary>
''' Checks the started main window: both text boxes and both list views exist, ListView1 has eleven
''' columns, and FuncConvertType turns 7 into a name and a name into 5.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartOpensTheMainWindowWithItsControls()
        Dim names As String() = Run(Function(frm) frm.Controls.Cast(Of Control).Select(Function(c) c.Name).ToArray())
        Assert.Contains("RichTextBox1", names)
        Assert.Contains("RichTextBox2", names)
        Assert.Contains("ListView1", names)
        Assert.Contains("ListView2", names)
        Assert.Equal(11, Run(Function(frm) frm.ListView1.Columns.Count))
        Assert.Equal("正規表現置換", Run(Function(frm) frm.FuncConvertType(7)))
        Assert.Equal(5, Run(Function(frm) frm.FuncConvertType("全角文字列")))
    End Sub
End Class
