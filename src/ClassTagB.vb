''' <summary>
''' Subclass of ClassTag that adds nothing, reusing all its parsing and checks.
''' </summary>
Public Class ClassTagB
    Inherits ClassTag
    Public Sub New()
    End Sub
End Class
