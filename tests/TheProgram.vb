Imports System.Reflection
Imports System.Threading

' The program's state is shared, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program once, through its own entry point (My.MyApplication), on a thread of its
''' own, and runs test code on that thread, where the program's default form instances live.
''' </summary>
Public Module TheProgram
    Private frmMain As Form1

    Public Function Run(Of T)(f As Func(Of Form1, T)) As T
        SyncLock GetType(TheProgram)
            If frmMain Is Nothing Then
                Dim thread As New Thread(Sub() AppDomain.CurrentDomain.ExecuteAssembly(GetType(Form1).Assembly.Location))
                thread.SetApartmentState(ApartmentState.STA)
                thread.IsBackground = True
                thread.Start()
                ' Under Mono the window is visible before Form1_Load has listed the rules, and an Invoke
                ' can run inside that Load, so the wait lasts until every rule is listed.
                Do Until frmMain IsNot Nothing AndAlso frmMain.IsHandleCreated AndAlso frmMain.Visible _
                    AndAlso hashTagNameAndStAttribute.Count = csTagList.hashTag.Count
                    Thread.Sleep(100)
                    frmMain = Application.OpenForms.OfType(Of Form1).FirstOrDefault()
                Loop
            End If
        End SyncLock
        Return frmMain.Invoke(Function() f(frmMain))
    End Function

    Public Sub Run(act As Action(Of Form1))
        Run(Function(frm)
                act(frm)
                Return True
            End Function)
    End Sub

    ''' <summary>
    ''' Answers the next modal dialog that the program shows: once it is up, act gets it.
    ''' </summary>
    Public Sub Answer(act As Action(Of Form))
        Dim tmr As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 Dim dlg As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal)
                                 If dlg Is Nothing Then Exit Sub
                                 tmr.Stop()
                                 act(dlg)
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>
    ''' Writes strText to a new file in the temporary folder, in enc (UTF-8 without a byte order
    ''' mark when none is given), and returns its path.
    ''' </summary>
    Public Function NewFile(strText As String, Optional enc As Text.Encoding = Nothing) As String
        Dim strPath As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        IO.File.WriteAllText(strPath, strText, If(enc, New Text.UTF8Encoding(False)))
        Return strPath
    End Function

    ''' <summary>
    ''' Opens strPath with the open command, runs the check command and returns the viewer's and
    ''' the messages' text.
    ''' </summary>
    Public Function OpenAndCheck(strPath As String) As String()
        Return Run(Function(frm)
                       AnswerFileDialog(strPath)
                       frm.開くToolStripMenuItem.PerformClick()
                       frm.チェックToolStripMenuItem.PerformClick()
                       Return New String() {frm.RichTextBox1.Text, frm.RichTextBox2.Text}
                   End Function)
    End Function

    ''' <summary>
    ''' Answers the next file dialog with strPath, as a user types it and presses its button.
    ''' </summary>
    Public Sub AnswerFileDialog(strPath As String)
        Answer(Sub(dlg)
                   Dim fd As Object = dlg.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
                   Dim cmb As ComboBox = GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fd)
                   cmb.Text = strPath
                   dlg.AcceptButton.PerformClick()
               End Sub)
    End Sub
End Module
