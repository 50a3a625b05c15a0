''' <summary>
''' Pairs the name printed on a badge with the ID encoded in its barcode.
''' </summary>
Public Class BadgeInfo
    Public Property Name As String
    Public Property ID As String

    Public Sub New(ByVal name As String, ByVal id As String)
        Me.Name = name
        Me.ID = id
    End Sub
End Class
