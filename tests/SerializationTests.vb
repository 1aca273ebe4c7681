Imports System.Drawing
Imports System.Runtime.Serialization
Imports Alrino.Serialization

''' <summary>Round trips through Alrino.Serialization.Serialization.</summary>
Public Class SerializationTests
    <Serializable>
    Public Class Person
        Public Property Name As String
        Public Property Age As Integer
    End Class

    Private Shared ReadOnly Sample As New Person With {.Name = "李雷", .Age = 30}

    <Fact>
    Public Sub JsonRoundTrip()
        Dim Text As String = Serialization.JsonSerialization(Sample)
        Dim Back = CType(Serialization.JsonDeSerialization(Text, GetType(Person)), Person)
        Assert.Equal({Sample.Name, CStr(Sample.Age)}, {Back.Name, CStr(Back.Age)})
        Assert.Throws(Of NullReferenceException)(Function() Serialization.JsonSerialization(Nothing))
    End Sub

    <Fact>
    Public Sub XmlRoundTripAndLeavingMembersOut()
        Dim Back = CType(Serialization.XmlDeSerialization(Serialization.XmlSerialization(Sample), GetType(Person)), Person)
        Assert.Equal({Sample.Name, CStr(Sample.Age)}, {Back.Name, CStr(Back.Age)})
        Dim Text As String = Serialization.XmlSerialization(Sample, New List(Of String) From {"Name"})
        Assert.DoesNotContain("<Name>", Text)
        Back = CType(Serialization.XmlDeSerialization(Text, GetType(Person)), Person)
        Assert.Null(Back.Name)
        Assert.Equal(30, Back.Age)
    End Sub

    <Fact>
    Public Sub DataContractRoundTrip()
        Dim Back = CType(Serialization.DataDeSerialization(Serialization.DataSerialization(Sample), GetType(Person)), Person)
        Assert.Equal({Sample.Name, CStr(Sample.Age)}, {Back.Name, CStr(Back.Age)})
    End Sub

    ''' <summary>The binder reads back types of the library's own assembly and refuses all others.</summary>
    <Fact>
    Public Sub BinaryRoundTripThroughTheBinder()
        Dim Own As Object = Alrino.Data.F_Sql.SqlDataType.Image_
        Assert.Equal(Own, Serialization.BinaryDeSerialization(Serialization.BinarySerialization(Own)))
        Dim Text As String = Serialization.BinarySerialization(Sample)
        Assert.Throws(Of SerializationException)(Function() Serialization.BinaryDeSerialization(Text))
    End Sub

    <Fact>
    Public Sub ImageRoundTrip()
        Using Picture As New Bitmap(8, 6)
            Dim Back = Serialization.ImageDeSerialization(Serialization.ImageSerialization(Picture))
            Assert.Equal(Picture.Size, Back.Size)
            Assert.Equal(Imaging.ImageFormat.Jpeg.Guid, Back.RawFormat.Guid)
        End Using
    End Sub
End Class
