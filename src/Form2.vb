' Searches the text of Form1.RichTextBox1, colours every hit yellow on magenta, and lets the user
' step through the hits, with the current hit shown white on cyan. On load, the form stores
' Form1's RTF in backRichTextBox1. Each search, and the closing of the form, writes that copy
' back, which wipes earlier colouring. A search fills lstResult with hit positions and resets idx,
' and the navigation buttons then move idx through lstResult, repainting the old and new hit.
' Entered search strings are appended to lstSerchStr, which feeds the combo box.
Imports System.Drawing.Imaging
Imports System.Diagnostics

Public Class Form2
    ''' <summary>
    ''' Shared, so it can be read without an instance; it is true from Load until FormClosing.
    ''' </summary>
    Public Shared frm2Open As Boolean = False
    Private flagAnalysisOld As Boolean
    ''' <summary>
    ''' Holds the original RTF of Form1's box, captured on load; every search restores it first, so
    ''' positions and colours start from the unmarked text.
    ''' </summary>
    Public backRichTextBox1 As String
    Public strSerch As String
    ''' <summary>
    ''' Holds the character offsets of the hits in ascending order; idx is the current position in
    ''' it, -1 until the first search and 0 after each search.
    ''' </summary>
    Public lstResult As New List(Of Integer)
    Public idx As Integer = -1

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '（２）アプリケーションのアイコン設定
        Me.Icon = My.Resources.Resource1.xml_tag

        frm2Open = True

        ' Fills the combo in list order here, whereas the drop-down handler refills it newest
        ' first.
        If lstSerchStr.Count > 0 Then

            For i As Integer = 0 To lstSerchStr.Count - 1

                Me.ComboBox1.Items.Add(lstSerchStr(i))

            Next

        End If

        Me.Label1.Text = ""
        Me.Label2.Text = "0/0"

        backRichTextBox1 = Form1.RichTextBox1.Rtf

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim aStr As String = Me.ComboBox1.Text
        Me.Label1.Text = ""

        ' Empty input does nothing; a new string is added once to the history, and a string
        ' already in it is not added again.
        If aStr.Length = 0 Then Exit Sub
        If Not lstSerchStr.Contains(aStr) Then
            lstSerchStr.Add(aStr)
        End If

        strSerch = Me.ComboBox1.Text

        Dim intStart As Integer = 0

        Dim cntFind As Integer = 0
        Dim fndOptions As RichTextBoxFinds = RichTextBoxFinds.None

        If Me.CheckBox1.Checked = True Then
            fndOptions = RichTextBoxFinds.MatchCase
        End If

        ' With CheckBox2 ticked, the search starts at the first character of the line holding
        ' Form1's caret instead of offset 0; any failure falls back to 0.
        If CheckBox2.Checked = True Then
            Try
                Dim lineNo As Integer
                lineNo = Form1.RichTextBox1.GetLineFromCharIndex(Form1.RichTextBox1.SelectionStart)
                intStart = Form1.RichTextBox1.GetFirstCharIndexFromLine(lineNo)
            Catch ex As Exception
                intStart = 0
            End Try

        End If

        Dim findStart As Integer = 0

        ' Restoring the saved RTF removes the previous search's colours before the text is copied
        ' and searched again.
        Form1.RichTextBox1.Rtf = backRichTextBox1

        lstResult.Clear()
        Me.idx = 0


        Dim swatch As New Stopwatch
        Dim flagAsked As Boolean = False
        ' Matches are coloured one by one in this off-screen box, and the result is copied to
        ' Form1's box once after the loop.
        Dim rtbFind As New RichTextBox
        rtbFind.Multiline = True
        rtbFind.WordWrap = False
        swatch.Start()
        Form1.RichTextBox1.SuspendLayout()
        rtbFind.SuspendLayout()

        rtbFind.Rtf = Form1.RichTextBox1.Rtf
        ' Each pass finds the next hit from intStart; Find returns -1 when none is left, which
        ' makes findStart + 1 <= 0 and ends the loop.
        Do

            findStart = rtbFind.Find(strSerch, intStart, fndOptions)

            Dim lngNo As Integer
            Dim chLine As Integer
            lngNo = rtbFind.GetLineFromCharIndex(findStart)
            chLine = rtbFind.GetFirstCharIndexFromLine(lngNo)

            ' A hit whose offset lies 0 to 5 characters after its line start is skipped, neither
            ' coloured nor stored, and the search jumps past it; e.g. with a line starting at 100,
            ' "abc" at 103 is skipped and searching resumes at 106, while a hit at 106 is counted.
            If chLine <= findStart And chLine + 5 >= findStart Then
                '入れ子の場合の対応
                intStart = findStart + strSerch.Length
            Else
                If findStart >= 0 Then
                    rtbFind.SelectionStart = findStart
                    rtbFind.SelectionLength = strSerch.Length
                    rtbFind.SelectionColor = Color.Yellow
                    rtbFind.SelectionBackColor = Color.Magenta
                    cntFind += 1
                    lstResult.Add(findStart)
                End If

                ' Advancing by one rather than by the match length lets overlapping hits be found,
                ' e.g. "aa" in "aaa" at 0 and 1.
                intStart = findStart + 1
                ' Progress trace for long texts: with a 3-character string it prints whenever
                ' intStart is a multiple of 3000.
                If intStart Mod (strSerch.Length * 1000) = 0 Then Console.WriteLine("intStart = " & intStart & "／" & rtbFind.Rtf.Length)

                If Not flagAsked Then
                    ' The 20-second question is asked at most once per search because flagAsked
                    ' stays set.
                    If swatch.Elapsed.TotalSeconds > 20 Then
                        flagAsked = True
                        ' Answering No twice discards all hits and leaves Form1 showing the
                        ' restored, uncoloured text; answering No and then Yes leaves the loop and
                        ' shows the hits collected so far.
                        If MessageBox.Show("検索に時間がかかっています。このまま検索を続けますか？", "確認", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                            If MessageBox.Show("現在までに見つかった検索結果を表示しますか？", "確認", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                                Me.Label1.Text = "0件見つかりました"
                                Me.Label2.Text = "0/0"
                                lstResult.Clear()
                                rtbFind.Dispose()
                                Form1.RichTextBox1.ResumeLayout()
                                Exit Sub
                            Else
                                Exit Do
                            End If
                        End If
                    End If
                End If

            End If
        Loop Until findStart + 1 <= 0

        ' E.g. two hits give "2件見つかりました" and "1/2"; zero hits give "0/0".
        Me.Label1.Text = cntFind.ToString & "件見つかりました"
        If cntFind > 0 Then
            Me.Label2.Text = "1/" & cntFind.ToString
        Else
            Me.Label2.Text = "0/" & cntFind.ToString
        End If

        Form1.RichTextBox1.Rtf = rtbFind.Rtf

        rtbFind.ResumeLayout()
        rtbFind.Dispose()
        Form1.RichTextBox1.ResumeLayout()

        If cntFind > 0 Then
            ' After sorting, the first hit becomes current, which matches the idx = 0 set before
            ' the search.
            lstResult.Sort()

            Form1.RichTextBox1.SelectionStart = lstResult(0)
            Form1.RichTextBox1.SelectionLength = strSerch.Length

            Form1.RichTextBox1.SelectionColor = Color.White
            Form1.RichTextBox1.SelectionBackColor = Color.Cyan

            Form1.RichTextBox1.ScrollToCaret()
        End If


    End Sub


    ''' <summary>
    ''' Restores the original RTF so highlights do not remain in Form1 after the dialog is gone.
    ''' </summary>
    Private Sub Form2_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Form1.RichTextBox1.SuspendLayout()

        Form1.RichTextBox1.Rtf = backRichTextBox1
        frm2Open = False
        Form1.RichTextBox1.ResumeLayout()
    End Sub

    Private Sub ComboBox1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDown
        ' Rebuilt on every drop-down from lstSerchStr in reverse, so the most recently added
        ' string is listed first.
        Me.ComboBox1.Items.Clear()

        For i As Integer = lstSerchStr.Count - 1 To 0 Step -1

            Me.ComboBox1.Items.Add(lstSerchStr(i))

        Next
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Next: only moves while a later hit exists; e.g. with 3 hits and idx 1, it paints hit 1
        ' back to yellow on magenta, makes hit 2 current and shows "3/3".
        If Me.lstResult.Count > 0 AndAlso idx < Me.lstResult.Count - 1 Then

            Form1.RichTextBox1.SelectionStart = lstResult(idx)
            Form1.RichTextBox1.SelectionLength = strSerch.Length
            Form1.RichTextBox1.SelectionColor = Color.Yellow
            Form1.RichTextBox1.SelectionBackColor = Color.Magenta

            idx += 1

            Form1.RichTextBox1.SelectionStart = lstResult(idx)
            Form1.RichTextBox1.SelectionLength = strSerch.Length
            Form1.RichTextBox1.SelectionColor = Color.White
            Form1.RichTextBox1.SelectionBackColor = Color.Cyan

            Me.Label2.Text = (idx + 1).ToString & "/" & Me.lstResult.Count.ToString
            Form1.RichTextBox1.ScrollToCaret()

        End If
    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Previous: requires idx > 0, so nothing changes at the first hit.
        If Me.lstResult.Count > 0 AndAlso idx > 0 Then

            Form1.RichTextBox1.SelectionStart = lstResult(idx)
            Form1.RichTextBox1.SelectionLength = strSerch.Length
            Form1.RichTextBox1.SelectionColor = Color.Yellow
            Form1.RichTextBox1.SelectionBackColor = Color.Magenta

            idx -= 1

            Form1.RichTextBox1.SelectionStart = lstResult(idx)
            Form1.RichTextBox1.SelectionLength = strSerch.Length
            Form1.RichTextBox1.SelectionColor = Color.White
            Form1.RichTextBox1.SelectionBackColor = Color.Cyan

            Me.Label2.Text = (idx + 1).ToString & "/" & Me.lstResult.Count.ToString

            Form1.RichTextBox1.ScrollToCaret()
        End If

    End Sub

    ''' <summary>
    ''' Repaints every stored hit in the normal yellow-on-magenta style, which also clears the
    ''' current-hit colouring; it relies on lstResult and strSerch from the last search.
    ''' </summary>
    Public Sub FuncSerchColorBack()
        For i As Integer = 0 To Me.lstResult.Count - 1


                Form1.RichTextBox1.SelectionStart = lstResult(i)
                Form1.RichTextBox1.SelectionLength = strSerch.Length
                Form1.RichTextBox1.SelectionColor = Color.Yellow
                Form1.RichTextBox1.SelectionBackColor = Color.Magenta


        Next
    End Sub

    Private Sub ComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox1.KeyDown
        ' Enter in the combo runs the same search as the search button.
        If e.KeyCode = Keys.Enter Then
            Button1_Click_1(New Object, New EventArgs)
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' First: the idx >= 0 guard keeps it inert before any search, since idx starts at -1.
        If Me.lstResult.Count > 0 AndAlso idx >= 0 Then

            Form1.RichTextBox1.SelectionStart = lstResult(idx)
            Form1.RichTextBox1.SelectionLength = strSerch.Length
            Form1.RichTextBox1.SelectionColor = Color.Yellow
            Form1.RichTextBox1.SelectionBackColor = Color.Magenta

            idx = 0
            Form1.RichTextBox1.SelectionStart = lstResult(idx)
            Form1.RichTextBox1.SelectionLength = strSerch.Length
            Form1.RichTextBox1.SelectionColor = Color.White
            Form1.RichTextBox1.SelectionBackColor = Color.Cyan


            Me.Label2.Text = (idx + 1).ToString & "/" & Me.lstResult.Count.ToString
            Form1.RichTextBox1.ScrollToCaret()
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Last: same guard; jumps to the final hit, e.g. 5 hits show "5/5".
        If Me.lstResult.Count > 0 AndAlso idx >= 0 Then

            Form1.RichTextBox1.SelectionStart = lstResult(idx)
            Form1.RichTextBox1.SelectionLength = strSerch.Length
            Form1.RichTextBox1.SelectionColor = Color.Yellow
            Form1.RichTextBox1.SelectionBackColor = Color.Magenta

            idx = Me.lstResult.Count - 1
            Form1.RichTextBox1.SelectionStart = lstResult(idx)
            Form1.RichTextBox1.SelectionLength = strSerch.Length
            Form1.RichTextBox1.SelectionColor = Color.White
            Form1.RichTextBox1.SelectionBackColor = Color.Cyan

            Me.Label2.Text = (idx + 1).ToString & "/" & Me.lstResult.Count.ToString
            Form1.RichTextBox1.ScrollToCaret()
        End If
    End Sub

    Public Shared Sub FuncForm2Close()
        ' Uses the Visual Basic default instance of Form2, so closing it also runs FormClosing and
        ' restores Form1's text.
        Form2.Close()
    End Sub
End Class

Public Class classSerchRch
    ''' <summary>
    ''' Plain holder for a start offset and a length.
    ''' </summary>
    Public intStart As Integer
    Public intLength As Integer
End Class
