Imports Alrino.Web

''' <summary>IpCommon's lookups: the first table entry found in the text gives the answer.</summary>
Public Class IpCommonTests
    <Fact>
    Public Sub GetCountryConvertShengFindsAnEntryOrNone()
        Assert.Equal("US", IpCommon.GetCountryConvertSheng("Los Angeles, US"))
        Assert.Equal("AE", IpCommon.GetCountryConvertSheng("Dubai, AE"))
        Assert.Equal("", IpCommon.GetCountryConvertSheng("Paris"))
        Assert.Throws(Of NullReferenceException)(Function() IpCommon.GetCountryConvertSheng(Nothing))
    End Sub

    <Fact>
    Public Sub GetShiFindsAnEntryOrNone()
        Assert.Equal("US", IpCommon.GetShi("US-CA"))
        Assert.Equal("SA", IpCommon.GetShi("Riyadh, SA"))
        Assert.Equal("", IpCommon.GetShi("Paris"))
    End Sub
End Class
