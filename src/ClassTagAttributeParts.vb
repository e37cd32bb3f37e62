''' <summary>
''' One piece of an attribute being split apart, with flags for which quote marks opened or closed
''' it.
''' </summary>
Public Class ClassTagAttributeParts
    Public intAttributeKinds As Integer = 0 ' 0:not defined 1:item item 2:item = value 3:item = value++ 4: item = "value"
    Public strAttriButePartsContents As String
    Public flagDoubleQuotationBegin As Boolean = False
    Public flagDoubleQuotationEnd As Boolean = False
    Public flagSingleQuotationBegin As Boolean = False
    Public flagSingleQuotationEnd As Boolean = False
    Public flagItemOnEqualNext As Boolean = False ' when "item = value" then this is True
End Class
