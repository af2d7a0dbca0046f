''' <summary>
''' FTP connection settings, serialized to XML, with defaults of port 22 and directory "/".
''' </summary>
Public Class cConfig
    Public Property FTPServer As String = ""
    Public Property FTPPort As Integer = 22
    Public Property FTPUser As String = ""
    Public Property FTPPassword As String = ""
    Public Property FTPUploadDirectory As String = "/"
End Class
