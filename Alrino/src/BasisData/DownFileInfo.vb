' Defines an XPO persistent record of one file download attempt: the path, whether the file
' existed, its size, whether the download succeeded, the client address and its location parts,
' the user agent, the referrer, any error text and when the record was added.
Imports System.Web
Imports DevExpress.Xpo

Namespace BasisData
Public Class DownFileInfo
    Inherits XPObject
    ''' <summary>
    ''' Both constructors set the same defaults, so strings start empty instead of Nothing and both
    ''' time stamps take the current local time; the session overload is the one used to save
    ''' through an XPO Session.
    ''' </summary>
    Public Sub New()
        FilePath = ""
        FileIsExists = False
        DownSize = 0R
        IsDownSucceed = False
        UserIpAddress = ""
        UserIpNation = ""
        UserIpSheng = ""
        UserIpShi = ""
        UserIpCountry = ""
        UserIpCountryInfo = ""
        UserAgent = ""
        UserUrlReferrer = ""
        DownErrorInfo = ""
        Adddate = Now
        AdddDateTimer = Now
    End Sub
    Public Sub New(session As Session)
        MyBase.New(session)
        FilePath = ""
        FileIsExists = False
        DownSize = 0R
        IsDownSucceed = False
        UserIpAddress = ""
        UserIpNation = ""
        UserIpSheng = ""
        UserIpShi = ""
        UserIpCountry = ""
        UserIpCountryInfo = ""
        UserAgent = ""
        UserUrlReferrer = ""
        DownErrorInfo = ""
        Adddate = Now
        AdddDateTimer = Now
    End Sub

    Public Property FilePath As String
    Public Property FileIsExists As Boolean
    Public Property DownSize As Double
    Public Property IsDownSucceed As Boolean
    ''' <summary>
    ''' XPO stores public fields as columns just as it does the properties above.
    ''' </summary>
    Public UserIpAddress As String
    Public UserIpNation As String
    Public UserIpSheng As String
    Public UserIpShi As String
    Public UserIpCountry As String
    Public UserIpCountryInfo As String
    ''' <summary>
    ''' nvarchar(MAX) columns hold text of any length, where the other strings get XPO's default
    ''' bounded size.
    ''' </summary>
    <DbType("nvarchar(MAX)")>
    Public UserAgent As String
    <DbType("nvarchar(MAX)")>
    Public UserUrlReferrer As String
    <DbType("nvarchar(MAX)")>
    Public DownErrorInfo As String
    ''' <summary>
    ''' The date column keeps only the day part of Adddate, while AdddDateTimer also keeps the time.
    ''' </summary>
    <DbType("date")>
    Public Property Adddate As Date
    <DbType("datetime")>
    Public Property AdddDateTimer As Date
End Class
End Namespace
