''' <summary>
''' Builds a fixed table of tag definitions on construction and exposes it through hashTag, keyed by
''' tag name. The table has three ClassTagIncludeElements. TreeView has flagYesNoElements False and
''' no attribute rules. node has five ClassTagElementsType rules: text, imageindex, tooltiptext,
''' name and tag. A second node entry, keyed by node followed by strEmptyTag, has four rules and no
''' tag rule. Each tag keeps its rules in its own hashTag, keyed by attribute name.
''' </summary>
Public Class ClassTagList
    Public intCountTag As Integer
    Public listTag As New List(Of ClassTagIncludeElements)
    Public hashTag As New Hashtable
    ''' <summary>
    ''' Appended to "node" so that the second node definition gets its own key in hashTag and can
    ''' carry different limits.
    ''' </summary>
    Private strEmptyTag As String = "369867934"

    Public Sub New()
        Dim csTag(2) As ClassTagIncludeElements
        For i As Integer = 0 To 2
            csTag(i) = New ClassTagIncludeElements
        Next

        csTag(0).strTagName = "TreeView"
        csTag(0).flagYesNoElements = False

        Dim csNode(5) As ClassTagElementsType
        Dim csNodeEmpty(4) As ClassTagElementsType
        For i As Integer = 0 To 4
            csNode(i) = New ClassTagElementsType
        Next
        For i As Integer = 0 To 3
            csNodeEmpty(i) = New ClassTagElementsType
        Next

        csTag(1).strTagName = "node"
        csTag(1).flagYesNoElements = True

        csNode(0).strTagName = "node"
        csNode(0).strElementName = "text"
        csNode(0).intType = 0
        csNode(0).intMaxLength = 127
        csNode(0).intMinLength = 0
        csNode(0).flagUpLowDifference = False

        csNode(1).strTagName = "node"
        csNode(1).strElementName = "imageindex"
        csNode(1).intType = 1
        csNode(1).intMaxLength = 3
        csNode(1).intMinLength = 3
        csNode(1).flagUpLowDifference = False

        csNode(2).strTagName = "node"
        csNode(2).strElementName = "tooltiptext"
        csNode(2).intType = 0
        csNode(2).intMaxLength = 127
        csNode(2).intMinLength = 1
        csNode(2).flagUpLowDifference = False

        csNode(3).strTagName = "node"
        csNode(3).strElementName = "name"
        csNode(3).intType = 0
        csNode(3).intMaxLength = 127
        csNode(3).intMinLength = 0
        csNode(3).flagUpLowDifference = False

        csNode(4).strTagName = "node"
        csNode(4).strElementName = "tag"
        csNode(4).intType = 1
        ' Integer.MaxValue is widened into the Long field, and it is the largest bound any rule
        ' here uses.
        csNode(4).intMaxLength = Integer.MaxValue
        csNode(4).intMinLength = 0
        csNode(4).flagUpLowDifference = False

        csTag(2).strTagName = "node" & strEmptyTag
        csTag(2).flagYesNoElements = True

        csNodeEmpty(0).strTagName = "node" & Module1.strEmptyTag
        csNodeEmpty(0).strElementName = "text"
        csNodeEmpty(0).intType = 0
        ' These rules differ from the plain node ones only in their numbers. For example, text
        ' allows up to 125 here against 127 there, and imageindex has bounds 1 to 2 against 3 to
        ' 3.
        csNodeEmpty(0).intMaxLength = 125
        csNodeEmpty(0).intMinLength = 0
        csNodeEmpty(0).flagUpLowDifference = False

        csNodeEmpty(1).strTagName = "node" & strEmptyTag
        csNodeEmpty(1).strElementName = "imageindex"
        csNodeEmpty(1).intType = 1
        csNodeEmpty(1).intMaxLength = 2
        csNodeEmpty(1).intMinLength = 1
        csNodeEmpty(1).flagUpLowDifference = False

        csNodeEmpty(2).strTagName = "node" & strEmptyTag
        csNodeEmpty(2).strElementName = "tooltiptext"
        csNodeEmpty(2).intType = 0
        csNodeEmpty(2).intMaxLength = 125
        csNodeEmpty(2).intMinLength = 1
        csNodeEmpty(2).flagUpLowDifference = False

        csNodeEmpty(3).strTagName = "node" & strEmptyTag
        csNodeEmpty(3).strElementName = "name"
        csNodeEmpty(3).intType = 0
        csNodeEmpty(3).intMaxLength = 127
        csNodeEmpty(3).intMinLength = 0
        csNodeEmpty(3).flagUpLowDifference = False

        ' Hashtable.Add throws on a duplicate key, so the attribute names within a tag and the
        ' three tag names must stay distinct.
        For i As Integer = 0 To 4
            csTag(1).hashTag.Add(csNode(i).strElementName, csNode(i))
        Next
        For i As Integer = 0 To 3
            csTag(2).hashTag.Add(csNodeEmpty(i).strElementName, csNodeEmpty(i))
        Next

        ' Count on the array is 3, one for each tag built above.
        intCountTag = csTag.Count()
        For i As Integer = 0 To 2
            hashTag.Add(csTag(i).strTagName, csTag(i))
        Next
    End Sub
End Class

Public Class Class4b

End Class
