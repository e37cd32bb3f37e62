Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The rules and branches that a check rests on, run on the modules' shared state, which each
''' test leaves as the program had it.
''' </summary>
Public Class RuleTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit disposes the class after each test, so this resets every piece of module state the
    ''' tests change to its starting value.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        csTagList = New ClassTagList
        arrayCs.Clear()
        listStrRichTextBox.Clear()
        listErrorMessage.Clear()
        hashTableTagName2.Clear()
        strRootTagName = ""
        flagRootError = False
    End Sub

    ''' <summary>
    ''' Puts one rule for tag "a" in force: length 2 to 5 (a value 2 to 5 for numbers), with an
    ''' attribute "v" of the same type and limits.
    ''' </summary>
    Private Sub SetRule(intType As Integer, Optional strMatch As String = "", Optional strReplace As String = "", Optional flagUpLowDifference As Boolean = False)
        ' A fresh ClassTagList replaces any rule from an earlier call, so only tag "a" has a rule.
        csTagList = New ClassTagList
        Dim csTag As New ClassTagIncludeElements With {.strTagName = "a", .flagYesNoElements = True, .tagType = intType,
            .tagMaxLength = 5, .tagMinLength = 2, .tagStrMatch = strMatch, .tagStrReplace = strReplace}
        ' The attribute rule sits under key "v"; the name matching test varies only the looked-up
        ' name and flagUpLowDifference.
        csTag.hashTag("v") = New ClassTagElementsType With {.strTagName = "a", .strElementName = "v", .intType = intType,
            .intMaxLength = 5, .intMinLength = 2, .strMatch = strMatch, .strReplace = strReplace, .flagUpLowDifference = flagUpLowDifference}
        csTagList.hashTag("a") = csTag
    End Sub

    Private Function TagContents(intType As Integer, strContents As String, Optional strMatch As String = "", Optional strReplace As String = "") As ClassTag
        SetRule(intType, strMatch, strReplace)
        ' strErr holds the text between the tags, and type 7 rewrites it in place, which the
        ' replace case reads back.
        Dim tg As New ClassTag With {.strTagName = "a", .strErr = strContents, .intKinds = 1}
        tg.FuncCheckTagContents()
        Return tg
    End Function

    Private Function AttributeContents(intType As Integer, strContents As String, Optional strMatch As String = "", Optional strReplace As String = "", Optional strName As String = "v", Optional flagUpLowDifference As Boolean = False) As ClassSetAttributeAndContent
        SetRule(intType, strMatch, strReplace, flagUpLowDifference)
        ' strContents is the attribute value; FuncCheckAll runs the rule checks and sets the flags
        ' and messages read below.
        Dim csSet As New ClassSetAttributeAndContent With {.strTagName = "a", .strAttributeName = strName, .strContents = strContents}
        csSet.FuncCheckAll()
        Return csSet
    End Function

    <Fact>
    Public Sub TagContentTypesZeroToSeven()
        Assert.False(TagContents(0, "abc").flagContentsError)
        ' Type 0 limits length: "abcdef" has 6 characters, over the maximum 5, and "a" has 1,
        ' under the minimum 2.
        Assert.True(TagContents(0, "abcdef").flagContentsError)
        Assert.True(TagContents(0, "a").flagContentsError)
        Assert.False(TagContents(1, "3").flagContentsError)
        Assert.True(TagContents(1, "x").flagContentsError)
        ' Type 1 compares the numeric value: 9 and 9.5 are both over 5 and give the same single
        ' message, while "x" fails as not numeric.
        Assert.Equal("  タグ名「a」の値が5より大きいです", TagContents(1, "9").listErrMessage.Single())
        Assert.Equal("  タグ名「a」の値が5より大きいです", TagContents(1, "9.5").listErrMessage.Single())
        Assert.False(TagContents(2, "abC").flagContentsError)
        ' Type 2 accepts half-width letters in any case; full-width letters fail.
        Assert.True(TagContents(2, "ａｂｃ").flagContentsError)
        ' Types 3 and 4 need all uppercase and all lowercase letters; one letter in the other case
        ' fails.
        Assert.False(TagContents(3, "ABC").flagContentsError)
        Assert.True(TagContents(3, "AbC").flagContentsError)
        Assert.False(TagContents(4, "abc").flagContentsError)
        Assert.True(TagContents(4, "aBc").flagContentsError)
        ' Type 5 accepts "日本語" but fails once a Latin letter is mixed in.
        Assert.False(TagContents(5, "日本語").flagContentsError)
        Assert.True(TagContents(5, "日本a").flagContentsError)
        Assert.False(TagContents(6, "ab12", "^[a-z]+\d+$").flagContentsError)
        Assert.True(TagContents(6, "12ab", "^[a-z]+\d+$").flagContentsError)
        ' A second FuncCheckTagContents call on content that matched returns True.
        Assert.True(TagContents(6, "ab12", "^[a-z]+\d+$").FuncCheckTagContents())
        ' Type 7 replaces each match of strMatch with strReplace, so "a-b" becomes "a_b" and
        ' flagReplace is set without an error.
        Dim tg As ClassTag = TagContents(7, "a-b", "-", "_")
        Assert.Equal("a_b", tg.strErr)
        Assert.True(tg.flagReplace)
        Assert.False(tg.flagContentsError)
        ' The pattern "(" cannot be parsed, and the check reports that as a content error.
        Assert.True(TagContents(7, "a-b", "(", "_").flagContentsError)
    End Sub

    <Fact>
    Public Sub AttributeContentTypesZeroToSeven()
        Assert.False(AttributeContents(0, "abc").flagContentsError)
        Assert.Equal("  タグ名「a」の属性「v」の長さが最大の長さより大きいです", AttributeContents(0, "abcdef").listErrMessage.Single())
        Assert.True(AttributeContents(0, "a").flagContentsError)
        Assert.False(AttributeContents(1, "3").flagContentsError)
        ' The attribute value 1 is below the minimum 2, so a number can fail on its range as well
        ' as on its form.
        Assert.True(AttributeContents(1, "1").flagContentsError)
        Assert.True(AttributeContents(1, "x").flagContentsError)
        Assert.False(AttributeContents(2, "abC").flagContentsError)
        Assert.True(AttributeContents(2, "ab1").flagContentsError)
        Assert.False(AttributeContents(3, "ABC").flagContentsError)
        Assert.True(AttributeContents(3, "ABc").flagContentsError)
        Assert.False(AttributeContents(4, "abc").flagContentsError)
        Assert.True(AttributeContents(4, "Abc").flagContentsError)
        Assert.False(AttributeContents(5, "日本語").flagContentsError)
        Assert.True(AttributeContents(5, "ａb").flagContentsError)
        Assert.False(AttributeContents(6, "x12", "\d").flagContentsError)
        Assert.True(AttributeContents(6, "xyz", "\d").flagContentsError)
        Assert.True(AttributeContents(6, "x12", "\d").FuncCheckType())
        Dim csSet As ClassSetAttributeAndContent = AttributeContents(7, "a-b", "-", "_")
        Assert.Equal("a_b", csSet.strContents)
        Assert.True(csSet.flagReplace)
        Assert.False(csSet.flagContentsError)
    End Sub

    <Fact>
    Public Sub AttributeNamesMatchWithoutCaseOnlyWhereTheRuleAllowsIt()
        ' With flagUpLowDifference False, name "V" still finds rule "v" and "x" fails as not
        ' numeric; with True, "V" finds no rule and nothing is checked.
        Assert.True(AttributeContents(1, "x", strName:="V").flagContentsError)
        Assert.False(AttributeContents(1, "x", strName:="V", flagUpLowDifference:=True).flagContentsError)
        ' A name with no rule at all is never checked, so any value passes.
        Assert.False(AttributeContents(1, "x", strName:="w").flagContentsError)
    End Sub

    <Fact>
    Public Sub TagNamesWithForbiddenCharactersAreMarked()
        ' "&" in a name fails FuncCheckTagName, which returns False, sets flagTagNameError and
        ' adds one message.
        Dim tg As New ClassTag With {.strTagName = "a&b", .intKinds = 2}
        Assert.False(tg.FuncCheckTagName())
        Assert.True(tg.flagTagNameError)
        Assert.Equal("  タグ名「a&b」に使えない文字が使われています", tg.listErrMessage.Single())
        ' The same name "/ab" passes or fails by intKinds alone, so the name check depends on the
        ' kind set on the tag.
        Assert.True(New ClassTag With {.strTagName = "/ab", .intKinds = intKindsMAX - 2}.FuncCheckTagName())
        Assert.False(New ClassTag With {.strTagName = "/ab", .intKinds = 2}.FuncCheckTagName())
        Assert.False(New ClassTag With {.strTagName = "a[1]", .intKinds = intKindsErrorMAX - 1}.FuncCheckTagName())
    End Sub

    <Fact>
    Public Sub AttributeOrderAndDoubles()
        SetRule(0)
        Dim csAttribute As New ClassTagAttribute With {.strTagName = "a"}
        ' A single-quoted value keeps both inner spaces, and the two values come back in the order
        ' written.
        csAttribute.FuncParseElement2(" v=""abc"" w='x  y'>")
        Assert.True(csAttribute.flagCorrectPartsOrder)
        Assert.Equal({"abc", "x  y"}, csAttribute.listCsSetAttributeAndContent.Select(Function(c) c.strContents))
        csAttribute = New ClassTagAttribute With {.strTagName = "a"}
        ' FuncParseElement is also covered, with a space inside a double-quoted value.
        csAttribute.FuncParseElement(" v=""a b"">")
        Assert.Equal("a b", csAttribute.listCsSetAttributeAndContent.Single().strContents)

        csAttribute = New ClassTagAttribute With {.strTagName = "a"}
        ' A comma between attributes clears flagCorrectPartsOrder, and so does an unquoted value
        ' below.
        csAttribute.FuncParseElement2(" v=""abc"" ,w=""x"">")
        Assert.False(csAttribute.flagCorrectPartsOrder)

        csAttribute = New ClassTagAttribute With {.strTagName = "a"}
        csAttribute.FuncParseElement2(" v=abc>")
        Assert.False(csAttribute.flagCorrectPartsOrder)

        csAttribute = New ClassTagAttribute With {.strTagName = "a"}
        ' The same name three times sets flagDoubleRegister on the whole attribute; of the three
        ' entries only the second carries the flag.
        csAttribute.FuncParseElement2(" v=""abc"" v=""de"" v=""fg"" />")
        Assert.True(csAttribute.flagDoubleRegister)
        Assert.Equal({False, True, False}, csAttribute.listCsSetAttributeAndContent.Select(Function(c) c.flagDoubleRegister))
    End Sub

    ''' <summary>
    ''' Reads strText with the program's own parser and returns the tags marked as having no pair.
    ''' </summary>
    Private Function UnpairedTags(strText As String) As String()
        ' Calling Dispose first clears listStrRichTextBox and listErrorMessage, which
        ' FuncCheckTagByTag adds to, so each call sees only its own tags.
        Dispose()
        ' FuncCheckTagByTag returns True for every input here, even when tags stay unpaired.
        Assert.True(FuncCheckTagByTag(strText, 0))
        Return listStrRichTextBox.Where(Function(tg) tg.flagNoPairTag).Select(Function(tg) tg.strTagName).ToArray()
    End Function

    <Fact>
    Public Sub PairingMarksTheTagsLeftWithoutAPair()
        Assert.Empty(UnpairedTags("<a x=""1""><b/>text</a>"))
        Assert.Empty(listErrorMessage)
        Assert.Equal({"b"}, UnpairedTags("<a><b></a>"))
        Assert.Equal("XMLファイルの整合性は正しくありません", listErrorMessage.Single())
        ' A closing tag with no opener is reported under its name with the slash, "/b".
        Assert.Equal({"/b"}, UnpairedTags("<a></b></a>"))
        ' Only b is unpaired: c closes itself and a still pairs with "</a>".
        Assert.Equal({"b"}, UnpairedTags("<a><b><c></c></a>"))
        ' Tags left open when the text ends are not marked.
        Assert.Empty(UnpairedTags("<a><b>"))
        ' A ">" inside text marks no tag; the tag at index 1 gets intKinds intKindsErrorMAX - 1.
        Assert.Empty(UnpairedTags("<a>x>y</a>"))
        Assert.Equal(intKindsErrorMAX - 1, listStrRichTextBox(1).intKinds)
        Dispose()
        ' An opening tag with no closer makes FuncCheckConsistencyXML return False and sets
        ' flagNoPairTag on it; tgOpen is also placed in listStrRichTextBox with intNo 0.
        Dim tgOpen As New ClassTag With {.intKinds = 2, .intNo = 0}
        listStrRichTextBox.Add(tgOpen)
        Assert.False(FuncCheckConsistencyXML(New ArrayList From {tgOpen}))
        Assert.True(tgOpen.flagNoPairTag)
        Assert.False(FuncCheckConsistencyXML(New ArrayList From {New ClassTag With {.intKinds = 2}, New ClassTag With {.intKinds = 1}}))
    End Sub

    <Fact>
    Public Sub EncodingsAreToldApart()
        Dim strText As String = "<a b=""日本語のテキストです、カタカナも"">漢字</a>"
        ' These are the standard byte order marks: EF BB BF for UTF-8, FF FE for UTF-16
        ' little-endian, FF FE 00 00 for UTF-32 little-endian and FE FF for UTF-16 big-endian.
        Assert.IsType(Of UTF8Encoding)(ClassEncoding.DetectEncodingFromBOM({&HEF, &HBB, &HBF, &H3C}))
        Assert.Equal(Encoding.Unicode.GetPreamble(), ClassEncoding.DetectEncodingFromBOM({&HFF, &HFE, &H3C, 0}).GetPreamble())
        ' FF FE followed by two zero bytes is taken as UTF-32, not as UTF-16 starting with a zero
        ' character.
        Assert.IsType(Of UTF32Encoding)(ClassEncoding.DetectEncodingFromBOM({&HFF, &HFE, 0, 0}))
        Assert.Equal(Encoding.BigEndianUnicode.GetPreamble(), ClassEncoding.DetectEncodingFromBOM({&HFE, &HFF, 0, &H3C}).GetPreamble())
        ' Text with no mark gives Nothing, so the caller must fall back to GetCode.
        Assert.Null(ClassEncoding.DetectEncodingFromBOM(Encoding.UTF8.GetBytes(strText)))
        ' GetCode tells apart Shift-JIS (932), EUC-JP (51932), ISO-2022-JP (50220) and UTF-8
        ' (65001) from the same Japanese text.
        For Each intCodePage As Integer In {932, 51932, 50220, 65001}
            Assert.Equal(intCodePage, ClassEncoding.GetCode(Encoding.GetEncoding(intCodePage).GetBytes(strText)).CodePage)
        Next
        ' "<a/>" in UTF-16 holds zero bytes and is taken as Unicode, while plain 7-bit bytes give
        ' ASCII.
        Assert.Equal(Encoding.Unicode, ClassEncoding.GetCode(Encoding.Unicode.GetBytes("<a/>")))
        Assert.Equal(Encoding.ASCII, ClassEncoding.GetCode(Encoding.ASCII.GetBytes("<a/>")))
        ' A lone &H80 byte fits none of the encodings tried, so GetCode returns Nothing.
        Assert.Null(ClassEncoding.GetCode({&H3C, &H80, &H3E}))
    End Sub

    <Fact>
    Public Sub RootRuleIsCheckedBothWays()
        ' The root name is set before the check, and FuncCheckWithXmlDocument compares the
        ' document's root against it.
        strRootTagName = "TreeView"
        Assert.True(FuncCheckWithXmlDocument("<TreeView><node text=""a""/></TreeView>", 0))
        Assert.False(flagRootError)
        ' Dispose clears strRootTagName and flagRootError, so the name is set again for the second
        ' case.
        Dispose()
        strRootTagName = "TreeView"
        ' A different root sets flagRootError while the call still returns True, so a root
        ' mismatch is reported through the flag.
        Assert.True(FuncCheckWithXmlDocument("<node text=""a""><node text=""b""/></node>", 0))
        Assert.True(flagRootError)
    End Sub
End Class
