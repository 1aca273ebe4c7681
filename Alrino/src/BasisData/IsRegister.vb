Namespace BasisData
Public Class IsRegister
    ''' <summary>
    ''' Shared, so one value serves the whole application domain across all requests and users.
    ''' </summary>
    Public Shared IsRegister As Boolean = False

    ''' <summary>The same flag under its short name.</summary>
    Public Shared Property k As Boolean
        Get
            Return IsRegister
        End Get
        Set(value As Boolean)
            IsRegister = value
        End Set
    End Property
End Class
End Namespace
