''' <summary>
''' Turns an XML string into a flat list of tag entries in listStrRichTextBox, then runs each
''' entry's own checks and copies the checked entries to arrayCs. There is one entry per opening
''' tag, closing tag, short-form element, text run, comment and other markup node, each marked with
''' an integer kind. FuncCheckWithXmlDocument parses the text with XmlDocument and records the
''' prolog nodes and the root's opening tag. It then hands the root to ParseChildNodes, which
''' recurses depth first so entries come out in document order, and appends the root's closing tag
''' last. Kinds for opening tags come from the entry's hashTableTagName or, for unknown names, from
''' the shared hashTableTagName2, and a closing tag gets intKindsMAX minus the opening kind. The
''' lists, hashTableTagName2 and flagRootError are only added to or set here, so whatever they hold
''' before a call carries into it.
''' </summary>
Module Module2

    Public frm2 As Form2

    Dim dict2 As New Dictionary(Of String, Integer)

    ''' <summary>判定するかのフラグ</summary>
    Private _flagAnalysis As Boolean = True

    ''' <summary>
    ''' Holds the root name from the last load. Leaving it empty turns the root match check in
    ''' FuncCheckWithXmlDocument off.
    ''' </summary>
    Public _strRootTagName As String = ""

    Public swFuncChangeColorTagName As New Stopwatch
    Public swFuncChangeColorTagNameNoPair As New Stopwatch
    Public swFuncCheckFlagRequired As New Stopwatch
    Public swFuncCheckFlagContentsError As New Stopwatch
    Public swFuncCheckFlagDoubleRegister As New Stopwatch
    Public swFuncCheckListErrMessage As New Stopwatch
    Public swFuncCheckListErrMessage2 As New Stopwatch
    Public swFuncReplaceAttributeContents As New Stopwatch
    Public swFuncCheckFlagTagContentsError As New Stopwatch
    Public swFuncCheckListErrorMessage As New Stopwatch


    ''' <summary>ロード時のルート要素名を保存する処理</summary>
    Public Property strRootTagName As String
        Get
            ' FuncCheckWithXmlDocument reads the expected root name through this property, and a
            ' value of Nothing turns the root check off just as an empty string does.
            Return _strRootTagName
        End Get
        Set(value As String)
            ' The value is stored exactly as given, with no trimming, so the later comparison with
            ' the parsed root name uses the raw string.
            _strRootTagName = value
        End Set
    End Property

    ''' <summary>判定するかのフラグ</summary>
    Public Property flagAnalysis As Boolean
        Get
            Return _flagAnalysis
        End Get
        Set(value As Boolean)

            _flagAnalysis = value

        End Set
    End Property

    ''' <summary>.Netの機能にて解析をする・・処理</summary>
    ''' <param name="strText">[in]対象の文字列</param>
    ''' <param name="index">[in]何番目の呼び出しかのインデックス</param>
    ''' <param name="flagOK">[in,out]要素不足OK判定</param>
    Function FuncCheckWithXmlDocument(strText As String, index As Integer, Optional ByRef flagOK As Boolean = False) As Boolean

        Dim doc As New System.Xml.XmlDocument() ' XMLドキュメントを作成
        ' With no resolver, LoadXml does not fetch external DTDs or external entities named in the
        ' text, so a DOCTYPE with a system identifier is parsed without being followed.
        doc.XmlResolver = Nothing

        Try

            ' Any well-formedness error throws here, before any entry is added, so on failure
            ' listStrRichTextBox and arrayCs are left exactly as they were.
            doc.LoadXml(strText)

        Catch ex As Exception

            ' The parser's message goes to RichTextBox2 on Form1's default instance and is
            ' appended, so messages from several calls pile up there.
            Form1.RichTextBox2.AppendText("XMLファイルの読み込みに失敗しました。　エラーメッセージ：" & ex.Message & vbNewLine)

            ' This test matches fragments of the localized XmlException text for a start tag that
            ' does not match its end tag. It only fires when the message contains all three
            ' fragments, and for every other error flagOK keeps the value the caller passed in.
            If ex.Message.Contains("開始タグ") AndAlso ex.Message.Contains("終了タグ") AndAlso ex.Message.Contains("対応していません") Then
                flagOK = True ' 要素不足でエラー
            End If

            ' False means only that the text could not be loaded. The success path below always
            ' returns True, whatever errors the checks later record in the entries.
            Return False
        End Try


        ' A successfully loaded document always has a document element, so walking siblings from
        ' the first child is sure to stop on it. The nodes passed on the way are the prolog, such
        ' as the XML declaration, comments and a DOCTYPE, in source order.
        Dim xn As System.Xml.XmlNode = doc.FirstChild
        Do While xn.NodeType <> System.Xml.XmlNodeType.Element

            ' Each entry gets its own new, empty attribute list, so later code that walks
            ' csAttribute.listCsSetAttributeAndContent finds zero items rather than Nothing.
            Dim csTagB As New ClassTagB
            Dim csAttribute As New ClassTagAttribute
            Dim csListSetAttributeAndContent As New List(Of ClassSetAttributeAndContent)
            Dim strWole As String = ""

            csTagB.strTagName = xn.Name
            strWole = xn.OuterXml

            csAttribute.listCsSetAttributeAndContent = csListSetAttributeAndContent
            csTagB.csAttribute = csAttribute
            csTagB.strWole = strWole

            ' Every prolog node, whatever its type, gets the same kind and keeps its exact
            ' OuterXml text as strWole.
            csTagB.intKinds = intKindsErrorMAX - 2
            listStrRichTextBox.Add(csTagB)

            xn = xn.NextSibling
        Loop

        ' IsEmpty is true only when the root was written in short form, such as <root/>. The form
        ' <root></root> takes the Else branch and gets a normal opening-tag kind.
        If doc.DocumentElement.IsEmpty Then

            Dim csTagB As New ClassTagB
            Dim csAttribute As New ClassTagAttribute
            Dim csListSetAttributeAndContent As New List(Of ClassSetAttributeAndContent)
            Dim strWole As String = ""
            ' The short-form root's name gets strEmptyTag appended, so its strTagName differs from
            ' that of an opening tag with the same element name.
            csTagB.strTagName = doc.DocumentElement.Name & strEmptyTag
            strWole &= "<" & doc.DocumentElement.Name
            ' xa.Value is the parsed value, so entity references such as &amp; appear decoded, and
            ' strWole is a rebuilt tag rather than the source text.
            For Each xa As System.Xml.XmlAttribute In doc.DocumentElement.Attributes
                Dim csSetAttributeAndContent As New ClassSetAttributeAndContent
                csSetAttributeAndContent.strAttributeName = xa.Name
                csSetAttributeAndContent.strContents = xa.Value
                csListSetAttributeAndContent.Add(csSetAttributeAndContent)
                strWole &= " " & xa.Name & "=""" & xa.Value & """"
            Next
            csAttribute.listCsSetAttributeAndContent = csListSetAttributeAndContent
            csTagB.csAttribute = csAttribute
            strWole &= ">"
            csTagB.strWole = strWole

            ' Kind 0 marks a short-form element. Such entries later pass through FuncCheckTagName
            ' together with the opening tags.
            csTagB.intKinds = 0

            listStrRichTextBox.Add(csTagB)

        Else

            Dim csTagB As New ClassTagB
            Dim csAttribute As New ClassTagAttribute
            Dim csListSetAttributeAndContent As New List(Of ClassSetAttributeAndContent)
            Dim strWole As String = ""
            csTagB.strTagName = doc.DocumentElement.Name
            strWole &= "<" & doc.DocumentElement.Name
            For Each xa As System.Xml.XmlAttribute In doc.DocumentElement.Attributes
                Dim csSetAttributeAndContent As New ClassSetAttributeAndContent
                csSetAttributeAndContent.strAttributeName = xa.Name
                csSetAttributeAndContent.strContents = xa.Value
                csListSetAttributeAndContent.Add(csSetAttributeAndContent)
                strWole &= " " & xa.Name & "=""" & xa.Value & """"
            Next
            csAttribute.listCsSetAttributeAndContent = csListSetAttributeAndContent
            csTagB.csAttribute = csAttribute
            strWole &= ">"
            csTagB.strWole = strWole

            ' A name known to the entry's own hashTableTagName takes its stored kind. Any other
            ' name takes a number from hashTableTagName2 and is added there first if it has not
            ' been seen before.
            If Not csTagB.hashTableTagName.ContainsKey(csTagB.strTagName) Then
                If Not hashTableTagName2.ContainsKey(csTagB.strTagName) Then

                    ' The number is computed before Add runs. For example, with 10 names in
                    ' hashTableTagName and 3 in hashTableTagName2, the new name gets 10 + 3 + 2 =
                    ' 15, and the next unseen name gets 16, as long as hashTableTagName's count
                    ' stays the same. hashTableTagName2 is not cleared here, so numbers keep
                    ' growing across calls.
                    hashTableTagName2.Add(csTagB.strTagName, csTagB.hashTableTagName.Count + hashTableTagName2.Count + 2)

                    csTagB.intKinds = hashTableTagName2(csTagB.strTagName)

                    ' Names outside hashTableTagName get flagRequired False. The registered branch
                    ' below leaves flagRequired at whatever ClassTagB gives it.
                    csTagB.flagRequired = False
                Else
                    csTagB.intKinds = hashTableTagName2(csTagB.strTagName)
                    csTagB.flagRequired = False
                End If
            Else
                csTagB.intKinds = csTagB.hashTableTagName(csTagB.strTagName)
            End If

            listStrRichTextBox.Add(csTagB)

        End If

        '再帰関数( Recursive function ) 
        ParseChildNodes(doc.DocumentElement)


        ' The root's closing entry is built after the recursion, so it follows every descendant
        ' entry and is the last entry this call adds.
        Dim csTagB3 As New ClassTagB
        Dim csAttribute3 As New ClassTagAttribute
        Dim csListSetAttributeAndContent3 As New List(Of ClassSetAttributeAndContent)
        Dim strWole3 As String = ""
        csTagB3.strTagName = doc.DocumentElement.Name
        strWole3 &= "</" & doc.DocumentElement.Name & ">"
        csAttribute3.listCsSetAttributeAndContent = csListSetAttributeAndContent3
        csTagB3.csAttribute = csAttribute3
        csTagB3.strWole = strWole3

        If Not csTagB3.hashTableTagName.ContainsKey(csTagB3.strTagName) Then
            If Not hashTableTagName2.ContainsKey(csTagB3.strTagName) Then

                hashTableTagName2.Add(csTagB3.strTagName, csTagB3.hashTableTagName.Count + hashTableTagName2.Count + 2)

                ' An opening kind k maps to the closing kind intKindsMAX - k, so an opening kind
                ' and its closing kind always add up to intKindsMAX. The split at intKindsMAX / 2
                ' below relies on this.
                csTagB3.intKinds = intKindsMAX - hashTableTagName2(csTagB3.strTagName)
                csTagB3.flagRequired = False
            Else
                csTagB3.intKinds = intKindsMAX - hashTableTagName2(csTagB3.strTagName)
                csTagB3.flagRequired = False
            End If
        Else
            csTagB3.intKinds = intKindsMAX - csTagB3.hashTableTagName(csTagB3.strTagName)
        End If

        listStrRichTextBox.Add(csTagB3)

        Dim strRootTagOfRead As String = ""

        Dim strRootTagOfPair As String = ""
        ' Every entry in listStrRichTextBox is scanned, including entries left by earlier calls,
        ' because this function only appends to that list and to arrayCs.
        For index2 As Integer = 0 To listStrRichTextBox.Count - 1


            '0は１、は存在しない、ルートタグ時（１タグに２つ未登録があれば２）
            If Not (listStrRichTextBox(index2).intKinds >= 0 And listStrRichTextBox(index2).intKinds <= intKindsMAX) Then
                ' Entries whose kind lies outside 0 to intKindsMAX are skipped before any check,
                ' so they are neither checked nor copied to arrayCs.
                Continue For
            End If

            '終了タグ以外を判定する
            If (listStrRichTextBox(index2).intKinds = 0 OrElse (listStrRichTextBox(index2).intKinds >= 2 And listStrRichTextBox(index2).intKinds <= intKindsMAX)) Then
                ' The condition leaves out only kind 1. Text entries therefore skip
                ' FuncCheckTagName and get FuncCheckTagContents below instead.
                listStrRichTextBox(index2).FuncCheckTagName()
            End If

            If Not strRootTagName Is Nothing Then
                If strRootTagName.Length > 0 Then
                    ' Kinds 2 to intKindsMAX / 2 are read as opening kinds and the first such name
                    ' is kept as the read root. Every closing kind above that overwrites
                    ' strRootTagOfPair, which ends as the root's closing tag, the last in the list.
                    If listStrRichTextBox(index2).intKinds >= 2 AndAlso listStrRichTextBox(index2).intKinds <= intKindsMAX / 2 Then
                        If strRootTagOfRead.Length = 0 Then
                            ' Only the first opening kind is kept, and the root's opening entry
                            ' comes before all of its descendants. The root is therefore taken as
                            ' read only if no earlier call left opening entries in the list.
                            strRootTagOfRead = listStrRichTextBox(index2).strTagName
                        End If
                    ElseIf listStrRichTextBox(index2).intKinds > intKindsMAX / 2 Then
                        strRootTagOfPair = listStrRichTextBox(index2).strTagName

                    End If
                End If
            End If
            ' Text entries keep their content in strErr and leave strWole empty, so kind 1 is let
            ' through both tests explicitly. Any other entry with a missing or empty strWole is
            ' not copied to arrayCs.
            If Not listStrRichTextBox(index2).strWole Is Nothing Or listStrRichTextBox(index2).intKinds = 1 Then
                ' In Visual Basic a Nothing string compares equal to "", so this test also
                ' excludes Nothing without throwing.
                If Not listStrRichTextBox(index2).strWole = "" Or listStrRichTextBox(index2).intKinds = 1 Then

                    listStrRichTextBox(index2).FuncGetTagName()

                    If listStrRichTextBox(index2).intKinds = 1 Then listStrRichTextBox(index2).FuncCheckTagContents()

                    arrayCs.Add(listStrRichTextBox(index2))
                End If
            End If
        Next

        If Not strRootTagName Is Nothing Then

            If strRootTagName.Length > 0 Then

                ' The root error is set when the stored name differs from either the root's
                ' opening or its closing tag found above.
                If strRootTagName <> strRootTagOfRead OrElse strRootTagName <> strRootTagOfPair Then

                    ' flagRootError is only ever set to True here, never cleared, so once a
                    ' mismatch is found it stays True across later calls until other code resets
                    ' it.
                    flagRootError = True

                End If

            End If

        End If

        Dim intErrMessageCount As Integer = 0

        For indexCs As Integer = 0 To arrayCs.Count - 1

            'フィールドのタグがエラータグ以外の場合に格納する・・・
            If CType(arrayCs(indexCs), ClassTag).intKinds <> intKindsErrorMAX - 1 Then

                If Not CType(arrayCs(indexCs), ClassTag).intKinds = 0 Then

                End If

                If Not CType(arrayCs(indexCs), ClassTag).csAttribute.flagCorrectPartsOrder Then
                    intErrMessageCount += 1
                End If

                For index2 As Integer = 0 To CType(arrayCs(indexCs), ClassTag).csAttribute.listCsSetAttributeAndContent.Count - 1

                    If Not CType(arrayCs(indexCs), ClassTag).csAttribute.listCsSetAttributeAndContent(index2).listErrMessage Is Nothing Then

                        For index3 As Integer = 0 To CType(arrayCs(indexCs), ClassTag).csAttribute.listCsSetAttributeAndContent(index2).listErrMessage.Count - 1

                            intErrMessageCount += 1

                        Next

                    End If

                Next
            Else
                'タグの種類がエラーならば、そのパーツ
                intErrMessageCount += 1

                For index2 As Integer = 0 To CType(arrayCs(indexCs), ClassTag).csAttribute.listParts.Count - 1

                Next

            End If

        Next


        Return True

    End Function

    ''' <summary>
    ''' Walks the same tree as ParseChildNodes but adds no entries.
    ''' </summary>
    Private Sub Parse2(node As System.Xml.XmlNode)

        ' Parse2 raises Debug.IndentLevel on entry and lowers it on exit, so the indent level
        ' after the call matches the level before it.
        Debug.IndentLevel += 1

        For Each xa As System.Xml.XmlAttribute In node.Attributes
        Next

        For Each childNode As System.Xml.XmlNode In node.ChildNodes
            Select Case childNode.NodeType
                Case System.Xml.XmlNodeType.Element
                    If CType(childNode, System.Xml.XmlElement).IsEmpty Then
                    End If
                    Parse2(childNode)
                Case System.Xml.XmlNodeType.Text
                    If String.IsNullOrWhiteSpace(childNode.Value) = True Then
                    End If
            End Select
        Next

        Debug.IndentLevel -= 1

    End Sub

    Private Sub ParseChildNodes(node As System.Xml.XmlNode)

        Debug.IndentLevel += 1

        ' node is always an element here, either the root or an Element child, so Attributes is
        ' not Nothing for this For Each.
        For Each xa As System.Xml.XmlAttribute In node.Attributes
        Next

        ' For each element, this loop adds its opening or short-form entry, then all of its
        ' descendants' entries through the recursion, then its closing entry, so the list follows
        ' source order.
        For Each childNode As System.Xml.XmlNode In node.ChildNodes
            ' Node types that have no Case, such as processing instructions, entity references and
            ' whitespace nodes, add no entry and so do not appear in the flat list.
            Select Case childNode.NodeType
                Case System.Xml.XmlNodeType.Element
                    If CType(childNode, System.Xml.XmlElement).IsEmpty Then

                        Dim csTagB As New ClassTagB
                        Dim csAttribute As New ClassTagAttribute
                        Dim csListSetAttributeAndContent As New List(Of ClassSetAttributeAndContent)
                        Dim strWole As String = ""
                        csTagB.strTagName = childNode.Name & strEmptyTag
                        strWole &= "<" & childNode.Name
                        For Each xa As System.Xml.XmlAttribute In childNode.Attributes
                            Dim csSetAttributeAndContent As New ClassSetAttributeAndContent
                            csSetAttributeAndContent.strAttributeName = xa.Name
                            csSetAttributeAndContent.strContents = xa.Value
                            csListSetAttributeAndContent.Add(csSetAttributeAndContent)
                            strWole &= " " & xa.Name & "=""" & xa.Value & """"
                        Next
                        csAttribute.listCsSetAttributeAndContent = csListSetAttributeAndContent
                        csTagB.csAttribute = csAttribute
                        ' The entry is closed with " />" and gets kind 0, the same kind as the
                        ' short-form root.
                        strWole &= " />"
                        csTagB.strWole = strWole

                        csTagB.intKinds = 0

                        listStrRichTextBox.Add(csTagB)
                    Else

                        Dim csTagB As New ClassTagB
                        Dim csAttribute As New ClassTagAttribute
                        Dim csListSetAttributeAndContent As New List(Of ClassSetAttributeAndContent)
                        Dim strWole As String = ""
                        csTagB.strTagName = childNode.Name
                        strWole &= "<" & childNode.Name
                        For Each xa As System.Xml.XmlAttribute In childNode.Attributes
                            Dim csSetAttributeAndContent As New ClassSetAttributeAndContent
                            csSetAttributeAndContent.strAttributeName = xa.Name
                            csSetAttributeAndContent.strContents = xa.Value
                            csListSetAttributeAndContent.Add(csSetAttributeAndContent)
                            strWole &= " " & xa.Name & "=""" & xa.Value & """"
                        Next
                        csAttribute.listCsSetAttributeAndContent = csListSetAttributeAndContent
                        csTagB.csAttribute = csAttribute
                        strWole &= ">"
                        csTagB.strWole = strWole

                        If Not csTagB.hashTableTagName.ContainsKey(csTagB.strTagName) Then
                            If Not hashTableTagName2.ContainsKey(csTagB.strTagName) Then

                                hashTableTagName2.Add(csTagB.strTagName, csTagB.hashTableTagName.Count + hashTableTagName2.Count + 2) 'intKinds領域の間隔補工

                                csTagB.intKinds = hashTableTagName2(csTagB.strTagName)

                                csTagB.flagRequired = False
                            Else
                                csTagB.intKinds = hashTableTagName2(csTagB.strTagName)
                                csTagB.flagRequired = False
                            End If
                        Else
                            csTagB.intKinds = csTagB.hashTableTagName(csTagB.strTagName)
                        End If

                        listStrRichTextBox.Add(csTagB)

                    End If

                    '再帰関数( Recursive function ) 
                    ParseChildNodes(childNode)

                    ' The closing entry and its kind lookup also run for short-form elements. An
                    ' unknown short-form name is therefore added to hashTableTagName2 without
                    ' strEmptyTag and uses up a number, even though this entry is then dropped.
                    Dim csTagB2 As New ClassTagB
                    Dim csAttribute2 As New ClassTagAttribute
                    Dim csListSetAttributeAndContent2 As New List(Of ClassSetAttributeAndContent)
                    Dim strWole2 As String = ""
                    csTagB2.strTagName = childNode.Name
                    strWole2 &= "</" & childNode.Name & ">"
                    csAttribute2.listCsSetAttributeAndContent = csListSetAttributeAndContent2
                    csTagB2.csAttribute = csAttribute2
                    csTagB2.strWole = strWole2

                    If Not csTagB2.hashTableTagName.ContainsKey(csTagB2.strTagName) Then
                        If Not hashTableTagName2.ContainsKey(csTagB2.strTagName) Then

                            hashTableTagName2.Add(csTagB2.strTagName, csTagB2.hashTableTagName.Count + hashTableTagName2.Count + 2)

                            csTagB2.intKinds = intKindsMAX - hashTableTagName2(csTagB2.strTagName)
                            csTagB2.flagRequired = False
                        Else
                            csTagB2.intKinds = intKindsMAX - hashTableTagName2(csTagB2.strTagName)
                            csTagB2.flagRequired = False
                        End If
                    Else
                        csTagB2.intKinds = intKindsMAX - csTagB2.hashTableTagName(csTagB2.strTagName)
                        ' Closing entries of names in hashTableTagName get flagRequired True. The
                        ' matching opening entries keep ClassTagB's own setting.
                        csTagB2.flagRequired = True
                    End If

                    ' A short-form element already has its kind 0 entry, so no closing entry is
                    ' added for it.
                    If Not CType(childNode, System.Xml.XmlElement).IsEmpty Then

                        listStrRichTextBox.Add(csTagB2)
                    End If


                Case System.Xml.XmlNodeType.Text


                    Dim csTagB As New ClassTagB
                    Dim csAttribute As New ClassTagAttribute
                    Dim csListSetAttributeAndContent As New List(Of ClassSetAttributeAndContent)
                    Dim strWole As String = ""
                    ' A text entry takes its parent element's name, which ties the text to the tag
                    ' that encloses it. The decoded InnerText is stored in strErr, while strWole
                    ' stays empty.
                    csTagB.strTagName = childNode.ParentNode.Name
                    strWole = childNode.InnerText
                    csAttribute.listCsSetAttributeAndContent = csListSetAttributeAndContent
                    csTagB.csAttribute = csAttribute
                    csTagB.strErr = strWole
                    csTagB.intKinds = 1  'Textタグは１
                    ' Setting this true keeps the entry out of the part-order error count in
                    ' FuncCheckWithXmlDocument.
                    csTagB.csAttribute.flagCorrectPartsOrder = True

                    listStrRichTextBox.Add(csTagB)

                    If String.IsNullOrWhiteSpace(childNode.Value) = True Then
                    End If

                Case System.Xml.XmlNodeType.Comment

                    Dim csTagB As New ClassTagB
                    Dim csAttribute As New ClassTagAttribute
                    Dim csListSetAttributeAndContent As New List(Of ClassSetAttributeAndContent)
                    Dim strWole As String = ""
                    csTagB.strTagName = childNode.Name
                    strWole = childNode.OuterXml
                    csAttribute.listCsSetAttributeAndContent = csListSetAttributeAndContent
                    csTagB.csAttribute = csAttribute
                    csTagB.strWole = strWole
                    csTagB.csAttribute.flagCorrectPartsOrder = True
                    ' Comments get intKindsErrorMAX - 3, one below the kind given to prolog, CDATA
                    ' and other markup nodes. They are marked as having correct part order and
                    ' keep their full OuterXml text.
                    csTagB.intKinds = intKindsErrorMAX - 3
                    listStrRichTextBox.Add(csTagB)


                Case System.Xml.XmlNodeType.CDATA

                    Dim csTagB As New ClassTagB
                    Dim csAttribute As New ClassTagAttribute
                    Dim csListSetAttributeAndContent As New List(Of ClassSetAttributeAndContent)
                    Dim strWole As String = ""
                    ' A CDATA node's Name is always #cdata-section, and its OuterXml keeps the
                    ' <![CDATA[ and ]]> markers. Its kind is not 1, so its content never reaches
                    ' FuncCheckTagContents.
                    csTagB.strTagName = childNode.Name
                    strWole = childNode.OuterXml
                    csAttribute.listCsSetAttributeAndContent = csListSetAttributeAndContent
                    csTagB.csAttribute = csAttribute
                    csTagB.strWole = strWole
                    csTagB.intKinds = intKindsErrorMAX - 2
                    csTagB.csAttribute.flagCorrectPartsOrder = True

                    listStrRichTextBox.Add(csTagB)

                Case System.Xml.XmlNodeType.DocumentType

                    ' DocumentType, XmlDeclaration, Notation and Entity nodes all get the same
                    ' kind as prolog nodes and keep their OuterXml text. Unlike comments and
                    ' CDATA, they do not set flagCorrectPartsOrder.
                    Dim csTagB As New ClassTagB
                    Dim csAttribute As New ClassTagAttribute
                    Dim csListSetAttributeAndContent As New List(Of ClassSetAttributeAndContent)
                    Dim strWole As String = ""
                    csTagB.strTagName = childNode.Name
                    strWole = childNode.OuterXml
                    csAttribute.listCsSetAttributeAndContent = csListSetAttributeAndContent
                    csTagB.csAttribute = csAttribute
                    csTagB.strWole = strWole
                    csTagB.intKinds = intKindsErrorMAX - 2
                    listStrRichTextBox.Add(csTagB)

                Case System.Xml.XmlNodeType.XmlDeclaration

                    Dim csTagB As New ClassTagB
                    Dim csAttribute As New ClassTagAttribute
                    Dim csListSetAttributeAndContent As New List(Of ClassSetAttributeAndContent)
                    Dim strWole As String = ""
                    csTagB.strTagName = childNode.Name
                    strWole = childNode.OuterXml
                    csAttribute.listCsSetAttributeAndContent = csListSetAttributeAndContent
                    csTagB.csAttribute = csAttribute
                    csTagB.strWole = strWole
                    csTagB.intKinds = intKindsErrorMAX - 2
                    listStrRichTextBox.Add(csTagB)

                Case System.Xml.XmlNodeType.Notation

                    Dim csTagB As New ClassTagB
                    Dim csAttribute As New ClassTagAttribute
                    Dim csListSetAttributeAndContent As New List(Of ClassSetAttributeAndContent)
                    Dim strWole As String = ""
                    csTagB.strTagName = childNode.Name
                    strWole = childNode.OuterXml
                    csAttribute.listCsSetAttributeAndContent = csListSetAttributeAndContent
                    csTagB.csAttribute = csAttribute
                    csTagB.strWole = strWole
                    csTagB.intKinds = intKindsErrorMAX - 2
                    listStrRichTextBox.Add(csTagB)

                Case System.Xml.XmlNodeType.Entity

                    Dim csTagB As New ClassTagB
                    Dim csAttribute As New ClassTagAttribute
                    Dim csListSetAttributeAndContent As New List(Of ClassSetAttributeAndContent)
                    Dim strWole As String = ""
                    csTagB.strTagName = childNode.Name
                    strWole = childNode.OuterXml
                    csAttribute.listCsSetAttributeAndContent = csListSetAttributeAndContent
                    csTagB.csAttribute = csAttribute
                    csTagB.strWole = strWole
                    csTagB.intKinds = intKindsErrorMAX - 2
                    listStrRichTextBox.Add(csTagB)


            End Select
        Next

        Debug.IndentLevel -= 1

    End Sub


End Module
