' Data types for tag rules. ClassTagElementsType holds one attribute's rules: type code, length
' bounds, case flag, radio choice, match and replace patterns and regex options.
' ClassTagIncludeElements groups a tag's rules in hashTag, keyed by attribute name.
Imports System.Text.RegularExpressions

Public Class ClassTagElementsType
    Public strTagName As String
    Public strElementName As String
    Public intType As Integer
    Public intMaxLength As Long
    Public intMinLength As Long
    Public flagUpLowDifference As Boolean = True
    Public intRadioButton As Integer = 0
    Public strMatch As String
    Public strReplace As String
    Public regexOptions As RegexOptions
End Class

Public Class ClassTagIncludeElements
    Public strTagName As String
    Public flagYesNoElements As Boolean
    Public hashTag As New Hashtable
    Public tagType As Integer
    Public tagMaxLength As Integer
    Public tagMinLength As Integer
    Public tagIntRadioButton As Integer
    Public tagStrMatch As String
    Public tagStrReplace As String
    Public tagRegexOptions As RegexOptions
End Class

Public Class Class3b

End Class
