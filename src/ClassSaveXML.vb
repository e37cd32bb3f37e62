''' <summary>
''' Holds one tag's settings in public fields: name, root and empty flags, type, length bounds,
''' radio choice, and match, replace and regex-option strings. Its arrays carry the same kinds of
''' settings for each attribute, plus a case flag.
''' </summary>
Public Class ClassSaveXML
    Public TagName As String
    Public flagRoot As Boolean
    Public flagEmpty As Boolean
    Public flagEmptyNode As Boolean
    Public tagType As Integer
    Public tagMaxLength As Integer
    Public tagMinLength As Integer
    Public tagIntRadioButton As Integer
    Public tagStrMatch As String
    Public tagStrReplace As String
    Public tagStrRegexOptions As String

    Public AttributeName() As String
    Public Type() As Integer
    Public MaxLength() As Integer
    Public MinLength() As Integer
    Public flagUpLowDifference() As Boolean
    Public intRadioButton() As Integer
    Public strMatch() As String
    Public strReplace() As String
    Public strRegexOptions() As String


End Class
