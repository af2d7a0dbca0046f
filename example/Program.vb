Imports System.Globalization

''' <summary>
''' Does what the point-of-sale host does: hands in the connection string, prepares the working
''' folder and the settings, then runs one command and prints its result and ErrorString.
''' </summary>
Module Program
    Function Main(args As String()) As Integer
        ' Taken from this executable's own appSettings, and set before anything below reaches the
        ' database.
        gCxString = System.Configuration.ConfigurationManager.AppSettings("DetailConnectionString")
        CreateTempDir()
        ' Loads gConfig from its stored row, first storing the current settings when no row
        ' exists; the config command relies on this, since WriteConfig throws when the row is
        ' absent.
        ConfigurationManager.ReadConfig()
        Dim ok As Boolean
        Dim trigger As cCaisseClotureTriggerShp1 = Nothing
        ' Accepts only the exact yyyy-MM-dd form, so 2026-03-02 parses and 2026-3-2 throws
        ' FormatException.
        Dim day = Function(text As String) Date.ParseExact(text, "yyyy-MM-dd", CultureInfo.InvariantCulture)
        ' With no argument the usage case is chosen; a known command with too few arguments throws
        ' IndexOutOfRangeException instead.
        Select Case If(args.Length > 0, args(0), "")
            Case "config"
                gConfig.FTPServer = args(1)
                gConfig.FTPPort = CInt(args(2))
                gConfig.FTPUser = args(3)
                gConfig.FTPPassword = args(4)
                gConfig.FTPUploadDirectory = args(5)
                ConfigurationManager.WriteConfig()
                ok = True
            Case "jour"
                trigger = New cCaisseClotureTriggerShp1()
                ok = trigger.GenerateCaissesJour(day(args(1)))
            Case "multi"
                trigger = New cCaisseClotureTriggerShp1()
                ok = trigger.GenerateMultiCaisse(CInt(args(1)), day(args(2)), day(args(3)))
            Case Else
                Console.Error.WriteLine("usage: example.exe config SERVER PORT USER PASSWORD DIRECTORY | jour YYYY-MM-DD | multi IDMAG YYYY-MM-DD YYYY-MM-DD")
                Return 2
        End Select
        Console.WriteLine(ok)
        ' Only the jour and multi commands create a trigger, so config prints just True.
        If trigger IsNot Nothing Then Console.Write(trigger.ErrorString)
        ' Exit code 0 on success and 1 when the command returned False; bad usage has already
        ' returned 2.
        Return If(ok, 0, 1)
    End Function
End Module
