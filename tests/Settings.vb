''' <summary>Reads the ports of 001_ASP/site.conf, the settings the start command and tests/run use.</summary>
Public Module Settings
    ''' <summary>The site's folder, 001_ASP, found above the test assembly.</summary>
    Public ReadOnly SiteDir As String = FindSiteDir()

    Private Function FindSiteDir() As String
        Dim Folder As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not File.Exists(Path.Combine(Folder.FullName, "001_ASP", "site.conf"))
            Folder = Folder.Parent
        End While
        Return Path.Combine(Folder.FullName, "001_ASP")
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
