Option Explicit On

Imports System.Reflection

Public Class frmVersion

    ''' <summary>
    ''' Mirrors the Win32 SHFILEINFO layout that SHGetFileInfo fills in. The two fixed-length
    ''' strings marshal inline as 260- and 80-character buffers, so any cbFileInfo passed must be
    ''' the size of this layout.
    ''' </summary>
    Private Structure SHFILEINFO
        Dim hIcon As IntPtr ' アイコンのハンドル
        Dim iIcon As IntPtr ' アイコンのインデックス
        Dim dwAttributes As Integer
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    Private Const SHGFI_ICON As Integer = &H100

    ' 小さいアイコンを指定
    Private Const SHGFI_LARGEICON As Integer = &H0
    Private Const SHGFI_SMALLICON As Integer = &H1

    ''' <summary>
    ''' The Ansi declaration makes pszPath and the structure's strings marshal as ANSI text.
    ''' </summary>
    Private Declare Ansi Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, _
                                                              ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, _
                                                              ByVal uFlags As Integer) As IntPtr

    Private Sub frmVersion_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Dim info As Assembly
        Dim s As String = My.Application.Info.AssemblyName
        info = Assembly.GetExecutingAssembly()
        ' The manifest resource name is the assembly name joined to the embedded file name. If no
        ' resource matches, the stream is Nothing and the Bitmap constructor throws, so the form
        ' fails to load.
        Dim bmp As New Bitmap(info.GetManifestResourceStream(s & ".XMLタグチェッカーのアイコン画像.png"))
        Me.Icon = My.Resources.Resource1.xml_tag
        ' PictureBoxに表示する画像ファイルのパスを取得
        PictureBox1.Image = bmp

        ' バージョン情報を表示
        ' アプリケーションバージョン、製品名、会社名（取得できない場合は""が返る）
        Dim ver As String = Application.ProductVersion
        Dim product As String = Application.ProductName

        ' GetEntryAssembly returns the launching executable, which can differ from the executing
        ' assembly used for the image above.
        Dim asmReflect As Assembly = Assembly.GetEntryAssembly()
        ' 製品名＆バージョン
        Dim copyright As String = "-"
        Dim objAttributesF As Object() = asmReflect.GetCustomAttributes(GetType(System.Reflection.AssemblyCopyrightAttribute), False)
        If Not (objAttributesF Is Nothing) AndAlso (objAttributesF.Length > 0) Then
            Dim objFirstAttributeF As System.Reflection.AssemblyCopyrightAttribute = _
                    CType(objAttributesF(0), System.Reflection.AssemblyCopyrightAttribute)
            copyright = objFirstAttributeF.Copyright
        End If

        ' 概要
        Dim desc As String = ""
        Dim objAttributes As Object() = asmReflect.GetCustomAttributes(GetType(System.Reflection.AssemblyDescriptionAttribute), False)
        If Not (objAttributes Is Nothing) AndAlso (objAttributes.Length > 0) Then
            Dim objFirstAttribute As System.Reflection.AssemblyDescriptionAttribute = _
                CType(objAttributes(0), System.Reflection.AssemblyDescriptionAttribute)
            desc = objFirstAttribute.Description
        End If

        ' フォーム表示を設定
        Me.Text = product & " のバージョン情報"

        Label1.Text = product
        Label2.Text = "Version " & ver
        Label3.Text = copyright
        Label4.Text = "このソフトウェアは無料で利用できます。" & vbCrLf & _
                    "作者は、このソフトウェアの使用に起因するいかなる損害についても責任を負いません"


        LinkLabel1.Text = "http://homepage.example/"

    End Sub
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' This handles Click on the whole control rather than LinkClicked, so a click anywhere on the
    ''' label opens the page.
    ''' </summary>
    Private Sub LinkLabel1_Click(sender As System.Object, e As System.EventArgs) Handles LinkLabel1.Click

        '一度クリックされたリンクの色を変える 元に戻らない
        LinkLabel1.LinkVisited = True
        'リンク先をブラウザで開く
        System.Diagnostics.Process.Start("http://homepage.example/")

    End Sub
End Class
