' Saves and restores the tag-checking rules held in Form1.ListView1 and the shared
' hashTagNameAndStAttribute table, using an XML file written by XmlSerializer over a ClassSaveXML
' array. FuncSaveSettings builds one ClassSaveXML per list row. It fills it from the row's columns
' and from the attribute list stored in the table under the row's tag name, flattening that list
' into parallel arrays. FuncLoadSettings empties both list views and the table, deserializes the
' array, rebuilds one row per entry and registers each tag name in the table again with its
' attribute list. The two methods depend on each other's layout, so column indices, the spare
' trailing array slots, the empty-tag name substitution and the regex option text must change
' together.
Imports System.Text.RegularExpressions

''' <summary>
''' FuncSaveSettings writes the rule list from the main window to an XML file. FuncLoadSettings
''' reads such a file back and refills the list.
''' </summary>
Public Class ClassSerialize
    ''' <summary>
    ''' Nothing is written if the dialog is cancelled. Each row is read by column: 1 is the name; 2
    ''' to 4 are "●" marks for flagEmpty, flagEmptyNode and flagRoot; 5 is the type; 6 and 7 are the
    ''' maximum and minimum lengths; 8 to 10 are the match, replace and regex option text. Column 0
    ''' is not saved, because FuncLoadSettings writes it again as the 1-based row number.
    ''' </summary>
    Public Shared Sub FuncSaveSettings()

        Dim strFilePath As String
        ' OverwritePrompt asks before an existing file is replaced, and CheckPathExists refuses a
        ' folder that does not exist. RestoreDirectory puts the process's current directory back
        ' after the dialog closes.
        Dim SFD As New SaveFileDialog()
        SFD.FileName = "XMLタグチェッカーの設定.xml"
        SFD.InitialDirectory = Application.StartupPath
        SFD.Filter = "XMLファイル(*.xml;)|*.xml;|すべてのファイル(*.*)|*.*"
        SFD.FilterIndex = 1
        SFD.Title = "保存先のファイルを選択してください"
        SFD.RestoreDirectory = True
        SFD.OverwritePrompt = True
        SFD.CheckPathExists = True

        'ダイアログを表示する
        If (SFD.ShowDialog() = DialogResult.OK) Then
            strFilePath = SFD.FileName

            Dim iMaxCount = Form1.ListView1.Items.Count
            ' VB array bounds are inclusive, so this holds iMaxCount + 1 entries and the last stays
            ' Nothing. FuncLoadSettings stops at Count - 2 to skip that trailing entry, so change
            ' both together.
            Dim clsSerialize(iMaxCount) As ClassSaveXML

            ' With an empty list this loop does not run, so the file holds only the single Nothing
            ' entry, which the Count - 2 bound in FuncLoadSettings skips (Count 1 gives the range
            ' 0 to -1).
            For index = 0 To iMaxCount - 1
                ' A new object is made for each row, so no two array entries share one instance.
                Dim cls As New ClassSaveXML

                clsSerialize(index) = cls

                clsSerialize(index).TagName = Form1.ListView1.Items(index).SubItems(1).Text
                If Form1.ListView1.Items(index).SubItems(3).Text = "●" Then
                    ' For empty-node rows the name is stored with strEmptyTag2 replaced by
                    ' strEmptyTag. FuncLoadSettings reverses this when the flag is set. The
                    ' attribute lookup below uses this stored form, which is the key
                    ' FuncLoadSettings registers.
                    clsSerialize(index).TagName = clsSerialize(index).TagName.Replace(strEmptyTag2, strEmptyTag)
                End If
                ' Each flag is True only when the cell text is exactly "●"; blank or any other
                ' text saves False.
                If Form1.ListView1.Items(index).SubItems(2).Text = "●" Then
                    clsSerialize(index).flagEmpty = True
                Else
                    clsSerialize(index).flagEmpty = False
                End If
                If Form1.ListView1.Items(index).SubItems(3).Text = "●" Then
                    clsSerialize(index).flagEmptyNode = True
                Else
                    clsSerialize(index).flagEmptyNode = False
                End If
                If Form1.ListView1.Items(index).SubItems(4).Text = "●" Then
                    clsSerialize(index).flagRoot = True
                Else
                    clsSerialize(index).flagRoot = False
                End If
                Dim strType = Form1.ListView1.Items(index).SubItems(5).Text
                ' The column text is turned into the numeric type value. FuncLoadSettings converts
                ' it back to text for the column.
                clsSerialize(index).tagType = Form1.FuncConvertType(strType)
                ' IsNumeric guards Integer.Parse, and a blank or non-numeric cell saves 0. A blank
                ' column therefore comes back as "0" after a reload, because the loader assigns
                ' the number to the cell text.
                If IsNumeric(Form1.ListView1.Items(index).SubItems(6).Text) Then
                    clsSerialize(index).tagMaxLength = Integer.Parse(Form1.ListView1.Items(index).SubItems(6).Text)
                Else
                    clsSerialize(index).tagMaxLength = 0
                End If
                If IsNumeric(Form1.ListView1.Items(index).SubItems(7).Text) Then
                    clsSerialize(index).tagMinLength = Integer.Parse(Form1.ListView1.Items(index).SubItems(7).Text)
                Else
                    clsSerialize(index).tagMinLength = 0
                End If
                ' The match, replace and row-level option columns are kept as plain text. Unlike
                ' the per-attribute options below, the row-level option text is not turned into
                ' RegexOptions.
                clsSerialize(index).tagStrMatch = Form1.ListView1.Items(index).SubItems(8).Text
                clsSerialize(index).tagStrReplace = Form1.ListView1.Items(index).SubItems(9).Text
                Dim strRegOption = Form1.ListView1.Items(index).SubItems(10).Text
                clsSerialize(index).tagStrRegexOptions = strRegOption

                ' A row whose stored name is not in the table keeps every attribute array as
                ' Nothing, and FuncLoadSettings detects this by testing AttributeName IsNot
                ' Nothing. A name registered with an empty list gets arrays of one unused slot,
                ' which the loader's Length - 1 - 1 bound (-1) reads none of.
                If hashTagNameAndStAttribute.ContainsKey(clsSerialize(index).TagName) Then
                    Dim CurrentTagData As List(Of stAttribute) = hashTagNameAndStAttribute(clsSerialize(index).TagName)
                    Dim AttributeCountOfCurrentTag = CurrentTagData.Count

                    ' ReDim (n) also makes n + 1 slots, leaving an empty last slot. With 3
                    ' attributes each array has 4 entries, and FuncLoadSettings reads only indices 0
                    ' to 2 (Length - 1 - 1).
                    ReDim clsSerialize(index).AttributeName(AttributeCountOfCurrentTag)
                    ReDim clsSerialize(index).Type(AttributeCountOfCurrentTag)
                    ReDim clsSerialize(index).MaxLength(AttributeCountOfCurrentTag)
                    ReDim clsSerialize(index).MinLength(AttributeCountOfCurrentTag)
                    ReDim clsSerialize(index).flagUpLowDifference(AttributeCountOfCurrentTag)
                    ReDim clsSerialize(index).intRadioButton(AttributeCountOfCurrentTag)
                    ReDim clsSerialize(index).strMatch(AttributeCountOfCurrentTag)
                    ReDim clsSerialize(index).strReplace(AttributeCountOfCurrentTag)
                    ReDim clsSerialize(index).strRegexOptions(AttributeCountOfCurrentTag)
                    ' All nine arrays are filled at the same index i from the same list element,
                    ' and FuncLoadSettings rebuilds each stAttribute from one index across all of
                    ' them, so the arrays must stay aligned.
                    For i = 0 To AttributeCountOfCurrentTag - 1
                        clsSerialize(index).AttributeName(i) = CurrentTagData(i).attributeName
                        clsSerialize(index).Type(i) = CurrentTagData(i).intType
                        clsSerialize(index).MaxLength(i) = CurrentTagData(i).intMaxLen
                        clsSerialize(index).MinLength(i) = CurrentTagData(i).intMinLen
                        clsSerialize(index).flagUpLowDifference(i) = CurrentTagData(i).flagUpLowDifference
                        clsSerialize(index).intRadioButton(i) = CurrentTagData(i).intRadioButton
                        clsSerialize(index).strMatch(i) = CurrentTagData(i).strMatch
                        clsSerialize(index).strReplace(i) = CurrentTagData(i).strReplace

                        Dim tagRegexOptions As RegexOptions = CurrentTagData(i).regexOptions
                        ' Each option name is written with a trailing space after a leading blank,
                        ' so IgnoreCase plus Singleline gives " IgnoreCase Singleline ".
                        ' FuncLoadSettings reads the names back with Contains, so their order and
                        ' spacing do not matter. No name in this list contains another.
                        Dim optionsString As String = " "
                        If tagRegexOptions.HasFlag(RegexOptions.IgnoreCase) Then
                            optionsString += "IgnoreCase "
                        End If
                        If tagRegexOptions.HasFlag(RegexOptions.Multiline) Then
                            optionsString += "Multiline "
                        End If
                        If tagRegexOptions.HasFlag(RegexOptions.Singleline) Then
                            optionsString += "Singleline "
                        End If
                        If tagRegexOptions.HasFlag(RegexOptions.ExplicitCapture) Then
                            optionsString += "ExplicitCapture "
                        End If
                        If tagRegexOptions.HasFlag(RegexOptions.Compiled) Then
                            optionsString += "Compiled "
                        End If
                        If tagRegexOptions.HasFlag(RegexOptions.IgnorePatternWhitespace) Then
                            optionsString += "IgnorePatternWhitespace "
                        End If
                        If tagRegexOptions.HasFlag(RegexOptions.RightToLeft) Then
                            optionsString += "RightToLeft "
                        End If
                        If tagRegexOptions.HasFlag(RegexOptions.ECMAScript) Then
                            optionsString += "ECMAScript "
                        End If
                        If tagRegexOptions.HasFlag(RegexOptions.CultureInvariant) Then
                            optionsString += "CultureInvariant "
                        End If
                        clsSerialize(index).strRegexOptions(i) = optionsString

                    Next
                End If
            Next

            ' The root type is the ClassSaveXML array. FuncLoadSettings must use the same type to
            ' read the file back.
            Dim serializer As New Xml.Serialization.XmlSerializer(GetType(ClassSaveXML()))
            ' UTF-8 without a byte order mark is used, matching the reader in FuncLoadSettings.
            Dim sw As New System.IO.StreamWriter(strFilePath, False, New System.Text.UTF8Encoding(False))

            'シリアル化し、XMLファイルに保存する
            serializer.Serialize(sw, clsSerialize)
            '閉じる
            sw.Close()
        End If
    End Sub
    ''' <summary>
    ''' Nothing changes if the dialog is cancelled. Otherwise every row and table entry is rebuilt
    ''' from the file alone.
    ''' </summary>
    Public Shared Sub FuncLoadSettings()
        Dim strFilePath As String
        Dim ofd = New OpenFileDialog
        ofd.InitialDirectory = Application.StartupPath
        ofd.Filter = "XML|*.xml"

        If ofd.ShowDialog() = DialogResult.OK Then
            strFilePath = ofd.FileName

            ' These are emptied before the file is opened, so no old tag name is left to collide
            ' with the Hashtable.Add calls below. It also means a Deserialize failure leaves them
            ' empty.
            hashTagNameAndStAttribute.Clear()
            Form1.ListView1.Items.Clear()
            Form1.ListView2.Items.Clear()

            Dim serializer = New Xml.Serialization.XmlSerializer(GetType(ClassSaveXML()))
            Dim clsSerialize() As ClassSaveXML
            ' This StreamReader constructor still honours a byte order mark, so a file saved with
            ' one also loads.
            Using sr = New System.IO.StreamReader(strFilePath, New System.Text.UTF8Encoding(False))
                clsSerialize = serializer.Deserialize(sr)
            End Using

            ' Count - 2 skips the trailing Nothing entry that FuncSaveSettings saves. With 5 rows
            ' saved, the file holds 6 entries and indices 0 to 4 are read.
            For iXmlTagCount As Integer = 0 To clsSerialize.Count - 2
                ' The item text is the 1-based row number. Because the view was just cleared, row
                ' iXmlTagCount of the view is the entry being read, so Items(iXmlTagCount) refers
                ' to the row just added.
                Form1.ListView1.Items.Add((iXmlTagCount + 1).ToString)
                If clsSerialize(iXmlTagCount).flagEmptyNode Then
                    Form1.ListView1.Items(iXmlTagCount).SubItems.Add(clsSerialize(iXmlTagCount).TagName.Replace(strEmptyTag, strEmptyTag2))
                Else
                    Form1.ListView1.Items(iXmlTagCount).SubItems.Add(clsSerialize(iXmlTagCount).TagName)
                End If
                ' Nine blank subitems make indices 2 to 10 exist before they are set by index
                ' below; setting a subitem index that does not exist yet would throw. With the
                ' item text and the name, each row has 11 cells.
                Form1.ListView1.Items(iXmlTagCount).SubItems.Add("")
                Form1.ListView1.Items(iXmlTagCount).SubItems.Add("")
                Form1.ListView1.Items(iXmlTagCount).SubItems.Add("")
                Form1.ListView1.Items(iXmlTagCount).SubItems.Add("")
                Form1.ListView1.Items(iXmlTagCount).SubItems.Add("")
                Form1.ListView1.Items(iXmlTagCount).SubItems.Add("")
                Form1.ListView1.Items(iXmlTagCount).SubItems.Add("")
                Form1.ListView1.Items(iXmlTagCount).SubItems.Add("")
                Form1.ListView1.Items(iXmlTagCount).SubItems.Add("")

                Dim intType = clsSerialize(iXmlTagCount).tagType
                Dim strType As String = Form1.FuncConvertType(intType)
                Form1.ListView1.Items(iXmlTagCount).SubItems(5).Text = strType
                Form1.ListView1.Items(iXmlTagCount).SubItems(6).Text = clsSerialize(iXmlTagCount).tagMaxLength
                Form1.ListView1.Items(iXmlTagCount).SubItems(7).Text = clsSerialize(iXmlTagCount).tagMinLength
                Form1.ListView1.Items(iXmlTagCount).SubItems(8).Text = clsSerialize(iXmlTagCount).tagStrMatch
                Form1.ListView1.Items(iXmlTagCount).SubItems(9).Text = clsSerialize(iXmlTagCount).tagStrReplace
                Form1.ListView1.Items(iXmlTagCount).SubItems(10).Text = clsSerialize(iXmlTagCount).tagStrRegexOptions

                ' Each of the three branches adds exactly one table entry for the row. A flagEmpty
                ' row gets an empty attribute list even if the file holds attributes for it.
                ' Hashtable.Add throws when the key is already present, so two rows with the same
                ' stored name stop the load partway.
                If clsSerialize(iXmlTagCount).flagEmpty Then
                    Form1.ListView1.Items(iXmlTagCount).SubItems(2).Text = "●"
                    Dim TagData As List(Of stAttribute) = New List(Of stAttribute)
                    hashTagNameAndStAttribute.Add(clsSerialize(iXmlTagCount).TagName, TagData)
                ElseIf clsSerialize(iXmlTagCount).AttributeName IsNot Nothing Then
                    Dim TagDataList As List(Of stAttribute) = New List(Of stAttribute)
                    ' Length - 1 - 1 drops the spare last slot that FuncSaveSettings leaves when it
                    ' sizes the attribute arrays.
                    For iAttributeCount = 0 To clsSerialize(iXmlTagCount).AttributeName.Length - 1 - 1
                        ' Assigning Nothing to a Structure gives every field its default value,
                        ' and each field is then set from the arrays at the same index. tagName
                        ' takes the stored form of the row's name, the same string used as the
                        ' table key.
                        Dim TagData As stAttribute = Nothing
                        TagData.tagName = clsSerialize(iXmlTagCount).TagName
                        TagData.attributeName = clsSerialize(iXmlTagCount).AttributeName(iAttributeCount)
                        TagData.intType = clsSerialize(iXmlTagCount).Type(iAttributeCount)
                        TagData.intMaxLen = clsSerialize(iXmlTagCount).MaxLength(iAttributeCount)
                        TagData.intMinLen = clsSerialize(iXmlTagCount).MinLength(iAttributeCount)
                        TagData.flagUpLowDifference = clsSerialize(iXmlTagCount).flagUpLowDifference(iAttributeCount)
                        TagData.intRadioButton = clsSerialize(iXmlTagCount).intRadioButton(iAttributeCount)
                        TagData.strMatch = clsSerialize(iXmlTagCount).strMatch(iAttributeCount)
                        TagData.strReplace = clsSerialize(iXmlTagCount).strReplace(iAttributeCount)

                        ' The option text is turned back into flags; for example " IgnoreCase
                        ' Singleline " gives IgnoreCase Or Singleline, and an empty or blank
                        ' string gives None.
                        Dim strRegexOptions = clsSerialize(iXmlTagCount).strRegexOptions(iAttributeCount)
                        Dim optionsFromString As RegexOptions = RegexOptions.None
                        If strRegexOptions.Contains("IgnoreCase") Then
                            optionsFromString = optionsFromString Or RegexOptions.IgnoreCase
                        End If
                        If strRegexOptions.Contains("Multiline") Then
                            optionsFromString = optionsFromString Or RegexOptions.Multiline
                        End If
                        If strRegexOptions.Contains("Singleline") Then
                            optionsFromString = optionsFromString Or RegexOptions.Singleline
                        End If
                        If strRegexOptions.Contains("ExplicitCapture") Then
                            optionsFromString = optionsFromString Or RegexOptions.ExplicitCapture
                        End If
                        If strRegexOptions.Contains("Compiled") Then
                            optionsFromString = optionsFromString Or RegexOptions.Compiled
                        End If
                        If strRegexOptions.Contains("IgnorePatternWhitespace") Then
                            optionsFromString = optionsFromString Or RegexOptions.IgnorePatternWhitespace
                        End If
                        If strRegexOptions.Contains("RightToLeft") Then
                            optionsFromString = optionsFromString Or RegexOptions.RightToLeft
                        End If
                        If strRegexOptions.Contains("ECMAScript") Then
                            optionsFromString = optionsFromString Or RegexOptions.ECMAScript
                        End If
                        If strRegexOptions.Contains("CultureInvariant") Then
                            optionsFromString = optionsFromString Or RegexOptions.CultureInvariant
                        End If
                        TagData.regexOptions = optionsFromString

                        TagDataList.Add(TagData)
                    Next
                    hashTagNameAndStAttribute.Add(clsSerialize(iXmlTagCount).TagName, TagDataList)
                Else
                    Dim TagData As List(Of stAttribute) = New List(Of stAttribute)
                    hashTagNameAndStAttribute.Add(clsSerialize(iXmlTagCount).TagName, TagData)
                End If
                ' The flagEmptyNode and flagRoot marks are set independently of the three branches
                ' above; a cell whose flag is False stays blank.
                If clsSerialize(iXmlTagCount).flagEmptyNode Then
                    Form1.ListView1.Items(iXmlTagCount).SubItems(3).Text = "●"
                End If
                If clsSerialize(iXmlTagCount).flagRoot Then
                    Form1.ListView1.Items(iXmlTagCount).SubItems(4).Text = "●"
                End If
            Next
        End If
    End Sub
End Class

Public Class ClassSerializeB
End Class
