Imports System.Web.UI
Imports DevExpress.Web

''' <summary>
''' Look's CustomColumnDisplayText rules, raised by the grid as it renders the rows it was bound to.
''' </summary>
Public Class LookTests
    ''' <summary>Look as the page builder joins it: its grid field wires the handler.</summary>
    Private Class LookPage
        Inherits Look
        Public Function RenderGrid(Table As DataTable) As String
            ASPxGridView1 = New ASPxGridView()
            ASPxGridView1.DataSource = Table
            ASPxGridView1.DataBind()
            Dim Writer As New StringWriter()
            ASPxGridView1.RenderControl(New HtmlTextWriter(Writer))
            Return Writer.ToString()
        End Function
    End Class

    Private Shared Function Cells(Html As String) As String()
        Return Text.RegularExpressions.Regex.Matches(Html, "<td[^>]*>(.*?)</td>").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Public Sub FlagUpDownShowsOnOrOffDuty()
        Dim Table As New DataTable()
        Table.Columns.Add("FlagUpDown", GetType(Boolean))
        Table.Rows.Add(True)
        Table.Rows.Add(False)
        Assert.Equal({"上班", "下班"}, Cells(New LookPage().RenderGrid(Table)))
    End Sub

    <Fact>
    Public Sub DateShowsEmptyOrTheDatePart()
        Dim Table As New DataTable()
        Table.Columns.Add("Date_", GetType(Object))
        Table.Rows.Add(DBNull.Value)
        Table.Rows.Add(" ")
        Table.Rows.Add(New Date(2024, 3, 5, 8, 0, 0))
        Assert.Equal({"无记录", "无记录", "2024/3/05 "}, Cells(New LookPage().RenderGrid(Table)))
    End Sub

    <Fact>
    Public Sub UeEidShowsTheDatePart()
        Dim Table As New DataTable()
        Table.Columns.Add("UE_EID", GetType(Date))
        Table.Rows.Add(New Date(2024, 3, 5, 17, 30, 0))
        Assert.Equal({"2024/3/05 "}, Cells(New LookPage().RenderGrid(Table)))
    End Sub
End Class
