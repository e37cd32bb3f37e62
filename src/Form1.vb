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
        Return Math.Max(Array.IndexOf(strTypeNames, strType), 0)
    End Function

    Public Function FuncConvertType(intType As Integer) As String
        Return strTypeNames(intType)
    End Function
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
        ' The arguments are swapped (y before x), so text sorts in reverse, Z before A, by the
        ' current culture's rules.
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
        ' A larger value returns -1 and comes first: 10, 5, 2. Integer.Parse throws on empty,
        ' non-numeric or out-of-range text, and that aborts the sort.
        If Integer.Parse(item1.Text) > Integer.Parse(item2.Text) Then
            returnVal = -1
        ElseIf Integer.Parse(item1.Text) < Integer.Parse(item2.Text) Then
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
        ' A smaller value comes first: 2, 5, 10. Text must parse as an Integer, as in the
        ' comparer above.
        If Integer.Parse(item1.Text) > Integer.Parse(item2.Text) Then
            returnVal = 1
        ElseIf Integer.Parse(item1.Text) < Integer.Parse(item2.Text) Then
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
''' One highlighted range: its start offset, its character count and the colour to apply.
''' </summary>
Public Class classRichTextBox1Rtf
    Public intStart As Integer
    Public intLength As Integer
    Public color As Color
End Class

Public Class classRichTextBox1
    Public RichTextBox1b2 As New StringBuilder
    Public lst As New List(Of classRichTextBox1Rtf)
    Public idx As Integer
End Class

Public Class classRichTextBox2
    Public RichTextBox2 As New StringBuilder
    Public lst As New List(Of classRichTextBox1Rtf)
    Public idx As Integer
End Class

#End Region
