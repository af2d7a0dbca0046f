' Keeps gConfig in a single Version row whose nom is _key, with the cConfig stored as an XML
' string. ReadConfig loads that row into gConfig or, if the row is missing, creates it from the
' current gConfig. WriteConfig then overwrites it. On a new database, ReadConfig must run before
' WriteConfig, because WriteConfig uses First, which throws when no row matches.
Imports System.IO
Imports System.Xml.Serialization

Public Class ConfigurationManager

    Private Const _key = "Shp1_"

    Public Shared Sub ReadConfig()
        Using _dc As New dcShp1DataContext(gCxString)
            Dim version As Version = _dc.Version.FirstOrDefault(Function(x) x.nom = _key)
            If version IsNot Nothing Then
                ' The deserialized object replaces gConfig entirely. Any property missing from the
                ' stored XML keeps the default from cConfig's initializer.
                gConfig = LoadConfigFromString(version.version)
            Else
                version = New Version() With {.nom = _key, .version = GetStringConfig(gConfig)}
                _dc.Version.InsertOnSubmit(version)
                _dc.SubmitChanges()
            End If
        End Using
    End Sub

    Public Shared Sub WriteConfig()
        Using _dc As New dcShp1DataContext(gCxString)
            Dim version As Version = _dc.Version.First(Function(x) x.nom = _key)
            version.version = GetStringConfig(gConfig)
            _dc.SubmitChanges()
        End Using
    End Sub

    Public Shared Function LoadConfigFromString(value As String) As cConfig
        Dim serializer As New XmlSerializer(GetType(cConfig))
        Dim reader As New StringReader(value)
        Return CType(serializer.Deserialize(reader), cConfig)
    End Function

    Public Shared Function GetStringConfig(cfg As cConfig) As String
        Dim writer As New StringWriter()
        Dim serializer As New XmlSerializer(GetType(cConfig))
        serializer.Serialize(writer, cfg)
        Return writer.ToString()
    End Function

End Class
