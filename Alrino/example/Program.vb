Imports Alrino.Data
Imports Alrino.Serialization
Imports Alrino.Web

''' <summary>
''' Uses the library as a caller would: F_Sql against the SQL Server stand-in (a made-up table with two
''' rows), a Serialization round trip, and IpCommon's lookup. Argument: the SQL port (default 14330).
''' </summary>
Public Module Program
    Public Class Visit
        Public Property Page As String
        Public Property Count As Integer
    End Class

    Sub Main(args As String())
        Dim Port As String = If(args.Length > 0, args(0), "14330")
        Dim Sql As New F_Sql("127.0.0.1," & Port, "master", "sa", "example")
        Sql.ExecuteNonQuery("create table ExampleVisits(Id int identity(1,1) primary key, Page nvarchar(50), Count int)")
        Try
            Sql.Insert("ExampleVisits", {"Page", "Count"}, {"index.aspx", "3"})
            Sql.Insert("ExampleVisits", {"Page", "Count"}, {"look.aspx", "5"})
            For Each Row As DataRow In Sql.ExecuteReader_Table("select Id, Page, Count from ExampleVisits order by Id").Rows
                Console.WriteLine("row {0}: {1} visited {2} times", Row("Id"), Row("Page"), Row("Count"))
            Next
        Finally
            Sql.ExecuteNonQuery("drop table ExampleVisits")
        End Try

        Dim Json As String = Serialization.JsonSerialization(New Visit With {.Page = "main.aspx", .Count = 7})
        Dim Back = CType(Serialization.JsonDeSerialization(Json, GetType(Visit)), Visit)
        Console.WriteLine("json {0} -> {1} visited {2} times", Json, Back.Page, Back.Count)

        For Each Place In {"Chicago, US", "Paris"}
            Console.WriteLine("GetCountryConvertSheng(""{0}"") = ""{1}""", Place, IpCommon.GetCountryConvertSheng(Place))
        Next
    End Sub
End Module
