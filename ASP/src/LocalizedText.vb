''' <summary>
''' The pages' strings are hidden: they are not decoded here, and every id gives String.Empty.
''' </summary>
Public Class LocalizedText
    Public Shared Function GetString(Id As Integer) As String
        Return String.Empty
    End Function
End Class
