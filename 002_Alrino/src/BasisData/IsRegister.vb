Namespace BasisData
Public Class IsRegister
    ''' <summary>
    ''' Shared, so one value serves the whole application domain across all requests and users.
    ''' </summary>
    Public Shared k As Boolean = False
End Class
End Namespace
