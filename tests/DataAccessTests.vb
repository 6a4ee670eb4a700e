''' <summary>The data layer through Mono's SqlClient and the SQL Server stand-in.</summary>
Public Class DataAccessTests

    <Fact>
    Public Sub ParametersReachQueriesAndCommands()
        Dim bl = FreshCatalog("INSERT INTO passwrds (Pass_Name, Pass_Password) VALUES ('demo', 'pw')")
        Dim dt = bl.DataAccess.GetDataTable("SELECT Pass_Password FROM passwrds WHERE Pass_Name = @Pass_Name", {"@Pass_Name", "demo"}, 30)
        Assert.Equal("pw", dt.Rows(0)(0))
        ' ExecuteCommand returns the number of rows changed: only the one 'demo' row matches, so
        ' 1.
        Assert.Equal(1, bl.DataAccess.ExecuteCommand("UPDATE passwrds SET Pass_UserBadLoginAttempts = @n WHERE Pass_Name = @Pass_Name", {"@n", 4, "@Pass_Name", "demo"}, 30))
        ' No WHERE is needed here because the fresh catalog holds only the single row inserted
        ' above.
        Assert.Equal(4, CInt(Scalar(bl, "SELECT Pass_UserBadLoginAttempts FROM passwrds")))
    End Sub

    <Fact>
    Public Sub FailuresReachCallersAsTheyExpect()
        Dim bl = FreshCatalog()
        ' The two calls report failure differently: GetDataTable gives Nothing for a failing
        ' query, while ExecuteCommand lets the SqlException reach the caller.
        Assert.Null(bl.DataAccess.GetDataTable("SELECT * FROM NoSuchTable", Nothing, 30))
        Assert.Throws(Of SqlClient.SqlException)(Sub() bl.DataAccess.ExecuteCommand("UPDATE NoSuchTable SET x = 1", Nothing, 30))
    End Sub

    <Fact>
    Public Sub SettingsRoundTrip()
        FreshCatalog()
        modSettings.SaveSettingXml("Trends", "Settings", "Probe", "x1")
        Assert.Equal("x1", modSettings.GetSettingXml("Trends", "Settings", "Probe", "none"))
        modSettings.SaveSettingDB("Trends", "Settings", "School_ID", "012")
        ' Saving the same key twice overwrites it, so the read returns "013", not "012".
        modSettings.SaveSettingDB("Trends", "Settings", "School_ID", "013")
        Assert.Equal("013", modSettings.GetSettingDB("Trends", "Settings", "School_ID", "000"))
        ' With the server name pointing at a free port and DataAccess cleared, the database read
        ' returns the supplied default "000".
        modSettings.SaveSettingXml("Trends", "Settings", "ServerName", "127.0.0.1," & FreePort())
        modSettings.DataAccess = Nothing
        Assert.Equal("000", modSettings.GetSettingDB("Trends", "Settings", "School_ID", "000"))
    End Sub
End Class
