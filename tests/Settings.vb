<Assembly: TestFramework("SiteHostedTestFramework", "Tests")>

''' <summary>Reads the ports of ASP/site.conf, the settings the start command and tests/run use.</summary>
Public Module Settings
    ''' <summary>The site's folder, ASP, found above the test assembly.</summary>
    Public ReadOnly SiteDir As String = FindSiteDir()

    Private Function FindSiteDir() As String
        Dim Folder As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not File.Exists(Path.Combine(Folder.FullName, "ASP", "site.conf"))
            Folder = Folder.Parent
        End While
        Return Path.Combine(Folder.FullName, "ASP")
    End Function

    Public Function Setting(Name As String) As String
        Return File.ReadAllLines(Path.Combine(SiteDir, "site.conf")).First(Function(l) l.StartsWith(Name & "=")).Substring(Name.Length + 1).Trim()
    End Function

    ''' <summary>The tests' own SQL Server stand-in.</summary>
    Public ReadOnly Property SqlServer As String
        Get
            Return "127.0.0.1," & Setting("TEST_SQL_PORT")
        End Get
    End Property
End Module

''' <summary>
''' Runs the tests as the host runs the site in its folder, so that a request made in a test reads its
''' web.config. Set before any test, since Mono keeps the configuration of its first read; Mono keeps
''' its hosted flag's name internal.
''' </summary>
Public Class SiteHostedTestFramework
    Inherits Sdk.XunitTestFramework
    Public Sub New(MessageSink As Abstractions.IMessageSink)
        MyBase.New(MessageSink)
        AppDomain.CurrentDomain.SetData(".appPath", Path.Combine(SiteDir, "src") & Path.DirectorySeparatorChar)
        AppDomain.CurrentDomain.SetData(".appVPath", "/")
        AppDomain.CurrentDomain.SetData(CStr(GetType(Web.Hosting.ApplicationHost).GetField("MonoHostedDataKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)), "yes")
    End Sub
End Class
