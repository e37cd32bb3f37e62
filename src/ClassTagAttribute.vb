''' <summary>
''' Parses the attribute text of one tag into a list of parts and validates it. FuncParseElement or
''' FuncParseElement2 walk the text char by char and grow listParts with name, "=" and value parts,
''' then call FuncCheckPartsOrder. That method requires the repeating order name, "=", value, builds
''' one ClassSetAttributeAndContent per value and runs FuncCheckDoubleRegisterAttribute. Results
''' land in the public flags and lists rather than in return values. An instance holds one parse,
''' because parsing again appends to the same parts.
''' </summary>
Public Class ClassTagAttribute
    Public intKinds As Integer
    ''' <summary>
    ''' Collects, in order, the characters outside any value that fit no rule.
    ''' </summary>
    Public strErr As String
    Public strTagName As String
    Public hashTableTagName As New Hashtable
    ''' <summary>
    ''' Parts carry an intAttributeKinds code: 0 is an empty slot waiting for a token, 1 a name, 2
    ''' "=", 3 a value, and 9 (FuncParseElement2 only) a stray character.
    ''' </summary>
    Public listParts As New List(Of ClassTagAttributeParts)
    Public flagCorrectPartsOrder As Boolean = True
    Public csTagIncludeElements As New ClassTagIncludeElements
    Public listCsSetAttributeAndContent As New List(Of ClassSetAttributeAndContent)
    ''' <summary>
    ''' flagReplace and flagContentsError are set when any value's ClassSetAttributeAndContent
    ''' reports them, and nothing here clears them.
    ''' </summary>
    Public flagReplace As Boolean = False
    Public flagContentsError As Boolean = False
    Public flagDoubleRegister As Boolean = False

    ''' <summary>
    ''' Starts with one empty slot so the parsers can always read listParts.Last.
    ''' </summary>
    Public Sub New()
        Dim partsFirst As New ClassTagAttributeParts
        listParts.Add(partsFirst)
    End Sub

    ''' <summary>
    ''' Drops a whole run of leading whitespace, or else one char, and reports whether text remains.
    ''' The text must not be empty, since text(0) is read first.
    ''' </summary>
    Public Function FuncOneCharErase(ByRef text As String) As Boolean
        If text(0) = vbTab Or Char.IsWhiteSpace(text(0)) Then
            text = text.TrimStart()
        Else
            text = Mid(text, 2)
        End If
        Dim flagRemain As Boolean
        If text.Length <= 0 Then
            flagRemain = False
        Else
            flagRemain = True
        End If
        Return flagRemain
    End Function

    ''' <summary>
    ''' For a="1" b="2" the parts are a, =, 1, b, =, 2 plus a trailing empty slot that the next step
    ''' removes, and the values 1 and 2 are paired with a and b.
    ''' </summary>
    Public Function FuncCheckPartsOrder() As Boolean
        Dim flagResult As Boolean
        Dim intKindsOrder() As Integer
        Dim intKindsNext As Integer

        ' A closing quote leaves an empty slot for the next token, so drop that slot if nothing
        ' filled it. The slot after "=" stays, so a missing value breaks the order.
        If listParts.Last.intAttributeKinds = 0 AndAlso (listParts.Count < 2 OrElse listParts(listParts.Count - 2).intAttributeKinds <> 2) Then
            listParts.RemoveAt(listParts.Count - 1)
        End If

        ' The expected kinds are 1, 2, 3 repeating, for example 1 2 3 1 2 3 for two pairs, and the
        ' array has room past the last part.
        ReDim intKindsOrder(listParts.Count + 1)
        intKindsNext = 1
        For i As Integer = 0 To listParts.Count
            intKindsOrder(i) = intKindsNext
            intKindsNext += 1
            If intKindsNext >= 4 Then
                intKindsNext = 1
            End If
        Next

        ' The first mismatch returns False at once. Entries already built stay in the list, and
        ' the duplicate check is skipped. A trailing name with no "=" still fits the pattern and
        ' passes.
        For i As Integer = 0 To listParts.Count - 1
            If intKindsOrder(i) <> listParts(i).intAttributeKinds Then
                flagCorrectPartsOrder = False
                flagResult = False
                Return flagResult
            End If
            If intKindsOrder(i) = 3 Then
                Dim csSet As New ClassSetAttributeAndContent
                csSet.strTagName = strTagName
                ' Every earlier index matched, so index i - 2 is the name part for this value.
                csSet.strAttributeName = listParts(i - 2).strAttriButePartsContents
                csSet.strContents = listParts(i).strAttriButePartsContents
                csSet.FuncCheckAll()
                If csSet.flagContentsError Then
                    flagContentsError = True
                End If
                listCsSetAttributeAndContent.Add(csSet)
                If csSet.flagReplace Then
                    flagReplace = True
                End If
            End If
        Next

        flagCorrectPartsOrder = True
        FuncCheckDoubleRegisterAttribute()
        flagResult = True
        Return flagResult
    End Function

    ''' <summary>
    ''' Counts names in a Hashtable, starting each at 0. Only the second occurrence of a name is
    ''' flagged and given a message saying the attribute appears more than once in the tag. The
    ''' count then becomes 1, so later occurrences add nothing. Names are compared case-sensitively,
    ''' and the method always returns True.
    ''' </summary>
    Public Function FuncCheckDoubleRegisterAttribute() As Boolean
        Dim hashAttributeName As New Hashtable
        For i As Integer = 0 To listCsSetAttributeAndContent.Count - 1
            If hashAttributeName.ContainsKey(listCsSetAttributeAndContent(i).strAttributeName) Then
                If hashAttributeName(listCsSetAttributeAndContent(i).strAttributeName) = 0 Then
                    listCsSetAttributeAndContent(i).listErrMessage.Add("タグ名「" & listCsSetAttributeAndContent(i).strTagName & "」の属性「" & listCsSetAttributeAndContent(i).strAttributeName & "」が一つのタグに二つ以上あります")
                    listCsSetAttributeAndContent(i).flagDoubleRegister = True
                    flagDoubleRegister = True
                    hashAttributeName(listCsSetAttributeAndContent(i).strAttributeName) += 1
                End If
            Else
                hashAttributeName.Add(listCsSetAttributeAndContent(i).strAttributeName, 0)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Only double quotes delimit values here. The scan ends at the first &gt; or /&gt;, or when
    ''' the text runs out. The method always returns True, and the order check's outcome is left in
    ''' flagCorrectPartsOrder.
    ''' </summary>
    Public Function FuncParseElement(ByVal text As String) As Boolean
        Dim strRemain As String = text
        Do While strRemain.Length > 0
            If Char.IsWhiteSpace(strRemain(0)) Or strRemain(0) = vbTab Then
                ' Whitespace inside an open value belongs to the value and is kept char by char.
                If listParts.Last.intAttributeKinds = 3 Then
                    listParts.Last.strAttriButePartsContents &= strRemain(0)
                    strRemain = Mid(strRemain, 2)
                    Continue Do
                End If
                If FuncOneCharErase(strRemain) Then
                    Continue Do
                End If
                Exit Do
            End If

            ' A quote after a value closes it and opens an empty slot. After a name, it starts a
            ' value with no "=" between, which the order check rejects. In an empty slot, it opens
            ' a value.
            If strRemain(0) = """"c Then
                If listParts.Last.intAttributeKinds = 3 Then
                    Dim partsNew As New ClassTagAttributeParts
                    listParts.Add(partsNew)
                ElseIf listParts.Last.intAttributeKinds = 1 Then
                    Dim partsNew As New ClassTagAttributeParts
                    partsNew.intAttributeKinds = 3
                    listParts.Add(partsNew)
                ElseIf listParts.Last.intAttributeKinds = 0 Then
                    listParts.Last.intAttributeKinds = 3
                End If
            ElseIf strRemain(0) = "=" And Not listParts.Last.intAttributeKinds = 3 Then
                Dim partsEqual As New ClassTagAttributeParts
                partsEqual.intAttributeKinds = 2
                partsEqual.strAttriButePartsContents = "="
                listParts.Add(partsEqual)
                Dim partsNext As New ClassTagAttributeParts
                listParts.Add(partsNext)
            ElseIf Char.IsLetterOrDigit(strRemain(0)) OrElse strRemain(0) = "_" OrElse strRemain(0) = ":" _
                OrElse strRemain(0) = "+" OrElse strRemain(0) = "-" OrElse strRemain(0) = "*" _
                OrElse strRemain(0) = ";" OrElse strRemain(0) = "@" Then
                If listParts.Last.intAttributeKinds = 0 Then
                    listParts.Last.intAttributeKinds = 1
                    listParts.Last.strAttriButePartsContents &= strRemain(0)
                ElseIf listParts.Last.intAttributeKinds = 1 Then
                    listParts.Last.strAttriButePartsContents &= strRemain(0)
                ElseIf listParts.Last.intAttributeKinds <> 2 AndAlso listParts.Last.intAttributeKinds = 3 Then
                    listParts.Last.strAttriButePartsContents &= strRemain(0)
                End If
            Else
                ' Any other char ends the scan if it is > or begins />. Otherwise it joins an open
                ' value or is logged in strErr.
                If (strRemain.Length >= 2 AndAlso strRemain(0) = "/" AndAlso strRemain(1) = ">") OrElse strRemain(0) = ">" Then
                    Exit Do
                End If
                If listParts.Last.intAttributeKinds = 3 Then
                    listParts.Last.strAttriButePartsContents &= strRemain(0)
                Else
                    strErr &= strRemain(0)
                End If
            End If

            If Not FuncOneCharErase(strRemain) Then
                Exit Do
            End If
        Loop
        FuncCheckPartsOrder()
        Return True
    End Function

    ''' <summary>
    ''' Works like FuncParseElement but also accepts single-quoted values, and it records each stray
    ''' char outside a value as a kind 9 part, which makes the order check fail.
    ''' </summary>
    Public Function FuncParseElement2(ByVal text As String) As Boolean
        Dim strRemain As String = text
        Do While strRemain.Length > 0
            If Char.IsWhiteSpace(strRemain(0)) Or strRemain(0) = vbTab Then
                If listParts.Last.intAttributeKinds = 3 Then
                    listParts.Last.strAttriButePartsContents &= strRemain(0)
                    strRemain = Mid(strRemain, 2)
                    Continue Do
                End If
                If FuncOneCharErase(strRemain) Then
                    Continue Do
                End If
                Exit Do
            End If

            ' A single quote counts as a delimiter only in the slot right after "=" and only when
            ' no double quote opened that slot, so an apostrophe inside a double-quoted value
            ' stays text.
            If strRemain(0) = """"c _
                OrElse (strRemain(0) = "'"c And listParts.Last.flagItemOnEqualNext And Not listParts.Last.flagDoubleQuotationBegin) _
                OrElse (strRemain(0) = "'"c And listParts.Last.flagItemOnEqualNext And listParts.Last.flagSingleQuotationBegin) Then
                ' Only the quote that opened the value closes it cleanly. A different one, such as
                ' " inside '...', is logged in strErr but still closes the value.
                If listParts.Last.intAttributeKinds = 3 Then
                    If strRemain(0) = """"c And listParts.Last.flagDoubleQuotationBegin Then
                        Dim partsNew As New ClassTagAttributeParts
                        listParts.Add(partsNew)
                    ElseIf strRemain(0) = "'"c And listParts.Last.flagSingleQuotationBegin Then
                        Dim partsNew As New ClassTagAttributeParts
                        listParts.Add(partsNew)
                    Else
                        strErr &= strRemain(0)
                        Dim partsNew As New ClassTagAttributeParts
                        listParts.Add(partsNew)
                    End If
                ElseIf listParts.Last.intAttributeKinds = 1 Then
                    Dim partsNew As New ClassTagAttributeParts
                    partsNew.intAttributeKinds = 3
                    listParts.Add(partsNew)
                ElseIf listParts.Last.intAttributeKinds = 0 Then
                    listParts.Last.intAttributeKinds = 3
                    If strRemain(0) = """"c Then
                        listParts.Last.flagDoubleQuotationBegin = True
                    ElseIf strRemain(0) = "'"c Then
                        listParts.Last.flagSingleQuotationBegin = True
                    End If
                End If
            ElseIf strRemain(0) = "=" And Not listParts.Last.intAttributeKinds = 3 Then
                Dim partsEqual As New ClassTagAttributeParts
                partsEqual.intAttributeKinds = 2
                partsEqual.strAttriButePartsContents = "="
                listParts.Add(partsEqual)
                Dim partsNext As New ClassTagAttributeParts
                partsNext.flagItemOnEqualNext = True
                listParts.Add(partsNext)
            ElseIf Char.IsLetterOrDigit(strRemain(0)) OrElse strRemain(0) = "_" OrElse strRemain(0) = ":" _
                OrElse strRemain(0) = "+" OrElse strRemain(0) = "-" OrElse strRemain(0) = "*" _
                OrElse strRemain(0) = ";" OrElse strRemain(0) = "@" Then
                If listParts.Last.intAttributeKinds = 0 Then
                    listParts.Last.intAttributeKinds = 1
                    listParts.Last.strAttriButePartsContents &= strRemain(0)
                ElseIf listParts.Last.intAttributeKinds = 1 Then
                    listParts.Last.strAttriButePartsContents &= strRemain(0)
                ElseIf listParts.Last.intAttributeKinds <> 2 AndAlso listParts.Last.intAttributeKinds = 3 Then
                    listParts.Last.strAttriButePartsContents &= strRemain(0)
                End If
            Else
                If (strRemain.Length >= 2 AndAlso strRemain(0) = "/" AndAlso strRemain(1) = ">") OrElse strRemain(0) = ">" Then
                    Exit Do
                End If
                If listParts.Last.intAttributeKinds = 3 Then
                    listParts.Last.strAttriButePartsContents &= strRemain(0)
                Else
                    strErr &= strRemain(0)
                    Dim partsErr As New ClassTagAttributeParts
                    partsErr.intAttributeKinds = 9
                    listParts.Add(partsErr)
                End If
            End If

            If Not FuncOneCharErase(strRemain) Then
                Exit Do
            End If
        Loop
        FuncCheckPartsOrder()
        Return True
    End Function

End Class

''' <summary>
''' Declares no members.
''' </summary>
Public Class Class2b

End Class
