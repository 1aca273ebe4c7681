' Stand-in for the XPO persistence library, which no package registry here serves: only the members
' this project calls. Objects live in memory in the Session they were made in; nothing is written to
' a database, and XpoDefault.ConnectionString is only kept.
Namespace DevExpress.Xpo
    Public Class XpoDefault
        Public Shared ConnectionString As String
        Friend Shared ReadOnly DefaultSession As New Session()
    End Class

    ''' <summary>Holds the persistent objects made in it.</summary>
    Public Class Session
        Friend ReadOnly Objects As New List(Of Object)
    End Class

    ''' <summary>A persistent object with an integer key, Oid, given by its session.</summary>
    Public Class XPObject
        Public ReadOnly Property Oid As Integer
        Public ReadOnly Property Session As Session

        Public Sub New()
            Me.New(XpoDefault.DefaultSession)
        End Sub

        Public Sub New(session As Session)
            Me.Session = session
            SyncLock session.Objects
                session.Objects.Add(Me)
                Oid = session.Objects.Count
            End SyncLock
        End Sub
    End Class

    ''' <summary>The column type a persistent member is stored as.</summary>
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field)>
    Public Class DbTypeAttribute
        Inherits Attribute
        Public ReadOnly Property TypeName As String
        Public Sub New(typeName As String)
            Me.TypeName = typeName
        End Sub
    End Class

    ''' <summary>The objects of one type (and its subtypes) in a session, in the order they were made.</summary>
    Public Class XPCollection
        Inherits System.Collections.ObjectModel.Collection(Of Object)
        Public Sub New(session As Session, objType As Type)
            SyncLock session.Objects
                For Each obj In session.Objects
                    If objType.IsInstanceOfType(obj) Then Add(obj)
                Next
            End SyncLock
        End Sub
    End Class

    ''' <summary>One page of a collection: enumerating it gives the items of CurrentPage (zero-based).</summary>
    Public Class XPPageSelector
        Implements IEnumerable
        Public Property Collection As XPCollection
        Public Property PageSize As Integer
        Public Property CurrentPage As Integer

        Public ReadOnly Property PageCount As Integer
            Get
                If Collection Is Nothing OrElse Collection.Count = 0 Then Return 0
                If PageSize <= 0 Then Return 1
                Return (Collection.Count + PageSize - 1) \ PageSize
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            If Collection Is Nothing Then Return Enumerable.Empty(Of Object)().GetEnumerator()
            If PageSize <= 0 Then Return Collection.GetEnumerator()
            Return Collection.Skip(CurrentPage * PageSize).Take(PageSize).GetEnumerator()
        End Function
    End Class
End Namespace
