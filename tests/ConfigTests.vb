''' <summary>
''' Checks how ConfigurationManager keeps the settings. The XML text of a cConfig round-trips
''' through GetStringConfig and LoadConfigFromString, and elements missing from the text keep
''' cConfig's defaults (port 22, upload folder "/"). ReadConfig, on a database with no Version row
''' named Shp1_, stores the current gConfig there as XML, and later calls load it back. WriteConfig
''' throws InvalidOperationException until that row exists, so ReadConfig must run first. After
''' that, WriteConfig replaces the row's content.
''' </summary>
Public Class ConfigTests

    <Fact>
    Public Sub SettingsText_RoundTripsAndAbsentElementsKeepDefaults()
        Dim cfg As New cConfig With {.FTPServer = "sftp.local", .FTPPort = 2222, .FTPUser = "u", .FTPPassword = "p", .FTPUploadDirectory = "in"}
        Dim back = ConfigurationManager.LoadConfigFromString(ConfigurationManager.GetStringConfig(cfg))
        Assert.Equal({"sftp.local", "2222", "u", "p", "in"}, {back.FTPServer, CStr(back.FTPPort), back.FTPUser, back.FTPPassword, back.FTPUploadDirectory})

        Dim sparse = ConfigurationManager.LoadConfigFromString("<cConfig><FTPServer>h</FTPServer></cConfig>")
        Assert.Equal("h", sparse.FTPServer)
        Assert.Equal(22, sparse.FTPPort)
        Assert.Equal("/", sparse.FTPUploadDirectory)
    End Sub

    <Fact>
    Public Sub ReadConfig_FirstRunStoresTheRowThenLoadsIt()
        Reset()
        gConfig = New cConfig With {.FTPServer = "first"}
        ConfigurationManager.ReadConfig()
        Using dc As New dcShp1DataContext(CxString)
            Assert.Contains("<FTPServer>first</FTPServer>", dc.Version.Single(Function(v) v.nom = "Shp1_").version)
        End Using

        gConfig = New cConfig
        ConfigurationManager.ReadConfig()
        Assert.Equal("first", gConfig.FTPServer)
    End Sub

    <Fact>
    Public Sub WriteConfig_ReplacesTheRowAndThrowsWhenItIsAbsent()
        Reset()
        Assert.Throws(Of InvalidOperationException)(Sub() ConfigurationManager.WriteConfig())

        gConfig = New cConfig
        ConfigurationManager.ReadConfig()
        gConfig.FTPPort = 2200
        gConfig.FTPUser = "nouveau"
        ConfigurationManager.WriteConfig()
        gConfig = New cConfig
        ConfigurationManager.ReadConfig()
        Assert.Equal(2200, gConfig.FTPPort)
        Assert.Equal("nouveau", gConfig.FTPUser)
    End Sub

End Class
