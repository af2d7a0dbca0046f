Imports Syvoza.slBase

''' <summary>
''' Exports through the SQL Server stand-in and uploads to the sshd that stubs/start.sh runs.
''' </summary>
Public Class ExportTests
    ''' <summary>
    ''' The sshd's folder on this machine for the remote directory upload, read directly to see what
    ''' arrived.
    ''' </summary>
    Private Const UploadFolder = "/home/shp1ftp/upload"
    Private ReadOnly dc As New dcShp1DataContext(CxString)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test and clears both
    ''' the working folder and the upload folder, leaving Uploaded() with only this test's files.
    ''' </summary>
    Public Sub New()
        Reset()
        CreateTempDir()
        For Each folder In {tempDir, UploadFolder}
            For Each f In IO.Directory.GetFiles(folder) : IO.File.Delete(f) : Next
        Next
        gConfig = New cConfig With {.FTPServer = "localhost", .FTPPort = 2222, .FTPUser = "shp1ftp", .FTPPassword = "shp1ftp", .FTPUploadDirectory = "upload"}
    End Sub

    Private Function AddStore(name As String, Optional type As FournisseurType = FournisseurType.Magasin) As FournMag
        Dim store As New FournMag With {.raison_sociale = name, .type = type}
        dc.FournMag.InsertOnSubmit(store)
        dc.SubmitChanges()
        Return store
    End Function

    Private Function AddCaisse(store As FournMag, day As Date) As Caisse
        ' Setting FournMag attaches the caisse to the store's set, so SubmitChanges inserts it
        ' without InsertOnSubmit.
        Dim caisse As New Caisse With {.FournMag = store, .date = day, .empreinte = "e"}
        dc.SubmitChanges()
        Return caisse
    End Function

    Private Sub AddLine(caisse As Caisse, idArt As Long, optionTicket As Integer, modCrit As String, reglements As String)
        ' The placeholders become parameters. heure is the caisse's date plus 9.5 hours, so a
        ' caisse at 08:00 gives 17:30 and one at 19:00 gives 04:30 the next day. qteStock is
        ' always 3 and the other columns are fixed.
        dc.ExecuteCommand("INSERT INTO [dbo].[CaisseListeArt]([idCaisse], [idTicket], [idArt], [heure], [PV], [nom], [idTicketLigne], [quantite], [TVA], [idVendeur], [pAchat], [idMagStock], [optionTicket], [ModCrit], [typesReglements], [Fourn], [Cat], [sCat], [Model], [Coul], [Taille], [qteStock]) " &
                          "VALUES ({0}, 1, {1}, {2}, 12.50, 'vendeur', 1, 1, 20, 1, 6.00, {3}, {4}, {5}, {6}, 'F', 'C', 'SC', 'M', 'Noir', 'L', 3)",
                          caisse.id, idArt, caisse.date.AddHours(9.5), caisse.idMag, optionTicket, modCrit, reglements)
    End Sub

    ''' <summary>
    ''' stock alternates store and quantity; for example (paris, 5D, lyon, 7D) gives two StockMag
    ''' rows.
    ''' </summary>
    Private Sub AddArticle(id As Long, ean As String, ParamArray stock As Object())
        dc.Article.InsertOnSubmit(New Article With {.id = id, .codeB_EAN = ean})
        For i = 0 To stock.Length - 1 Step 2
            dc.StockMag.InsertOnSubmit(New StockMag With {.idArt = id, .idMag = CType(stock(i), FournMag).id, .quantite = CDec(stock(i + 1))})
        Next
        dc.SubmitChanges()
    End Sub

    Private Shared Function Uploaded() As String()
        Return IO.Directory.GetFiles(UploadFolder).Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
    End Function

    <Fact>
    Public Sub CreateTempDir_MakesTheWorkingFolderAndKeepsItsContents()
        IO.File.WriteAllText(IO.Path.Combine(tempDir, "keep.txt"), "x")
        CreateTempDir()
        Assert.Equal(IO.Path.Combine(IO.Path.GetTempPath(), "Shp1Data"), tempDir)
        Assert.True(IO.File.Exists(IO.Path.Combine(tempDir, "keep.txt")))
    End Sub

    <Fact>
    Public Sub Trigger_TakesTheStoresByIdForTheStockColumns()
        Dim zeta = AddStore("Zeta")
        Dim fourn = AddStore("Fourn", FournisseurType.Fournisseur)
        ' Zeta is created first, so it comes before Alpha by id. The supplier Fourn gets no stock
        ' column despite its stock of 9.
        Dim alpha = AddStore("Alpha")
        AddArticle(1001, "3000000000011", fourn, 9D, alpha, 4D)
        AddLine(AddCaisse(zeta, New Date(2026, 3, 2)), 1001, 0, "", "1")
        Assert.True(New cCaisseClotureTriggerShp1().GenerateCaissesJour(New Date(2026, 3, 2)))
        Dim lines = IO.File.ReadAllLines(IO.Path.Combine(tempDir, "Zeta_20260302.csv"))
        Assert.EndsWith(";qté;stock;Zeta;Alpha", lines(0))
        ' After the line's qteStock of 3.00, Zeta's cell is empty because Zeta has no stock row
        ' for the article, while Alpha shows 4.00.
        Assert.EndsWith(";3.00;;4.00", lines(1))
    End Sub

    <Fact>
    Public Sub GenerateCaissesJour_UploadsOneFilePerCaisseOfTheDay()
        Dim paris = AddStore("Paris"), lyon = AddStore("Lyon")
        AddArticle(1001, "3000000000011", paris, 5D, lyon, 7D)
        AddArticle(1002, "3000000000028", paris, 1D, lyon, 2D)
        AddLine(AddCaisse(paris, New Date(2026, 3, 2, 8, 0, 0)), 1001, 2, "Rouge;XL", "1,3")
        AddLine(AddCaisse(lyon, New Date(2026, 3, 2, 19, 0, 0)), 1002, 0, "", "2")
        AddCaisse(paris, New Date(2026, 3, 3))

        Dim trigger As New cCaisseClotureTriggerShp1()
        ' A noon time still selects both caisses of 2 March and leaves out the one of 3 March.
        Assert.True(trigger.GenerateCaissesJour(New Date(2026, 3, 2, 12, 0, 0)))
        Assert.Equal({"Lyon_20260302.csv", "Paris_20260302.csv"}, Uploaded())
        Dim parisLines = IO.File.ReadAllLines(IO.Path.Combine(UploadFolder, "Paris_20260302.csv"))
        Assert.Equal(2, parisLines.Length)
        Assert.StartsWith("Date;heure;magasin;Annulée;Règlements;EAN;", parisLines(0))
        Assert.EndsWith(";stock;Paris;Lyon", parisLines(0))
        ' optionTicket 2 shows as O, and payment ids 1,3 become their names joined by a comma.
        ' ModCrit's semicolons become slashes.
        Assert.Equal("02/03/2026;17:30:00;Paris;O;Espèces,Carte bancaire;3000000000011;1001;F;C;SC;M;Rouge/XL;Noir;L;6.00;12.50;1.00;3.00;5.00;7.00", parisLines(1))
        Dim lyonLine = IO.File.ReadAllLines(IO.Path.Combine(UploadFolder, "Lyon_20260302.csv"))(1)
        ' The date column stays 02/03/2026 although heure passed midnight, and optionTicket 0
        ' leaves Annulée empty.
        Assert.Equal("02/03/2026;04:30:00;Lyon;;Chèque;3000000000028;1002;F;C;SC;M;;Noir;L;6.00;12.50;1.00;3.00;1.00;2.00", lyonLine)
        Assert.Equal("", trigger.ErrorString)
    End Sub

    <Fact>
    Public Sub GenerateMultiCaisse_ExportsOneStoresRangeBoundsIncluded()
        Dim paris = AddStore("Paris"), lyon = AddStore("Lyon")
        For dayOfMonth = 1 To 4
            AddCaisse(paris, New Date(2026, 3, dayOfMonth, 18, 0, 0))
        Next
        AddCaisse(lyon, New Date(2026, 3, 2))
        ' Both bounds are included, so Paris's days 2 and 3 are exported. Days 1 and 4, and Lyon's
        ' caisse, are not.
        Assert.True(New cCaisseClotureTriggerShp1().GenerateMultiCaisse(paris.id, New Date(2026, 3, 2), New Date(2026, 3, 3)))
        Assert.Equal({"Paris_20260302.csv", "Paris_20260303.csv"}, Uploaded())
    End Sub

    <Fact>
    Public Sub UploadFailure_GivesFalseAndTheMessageAndKeepsTheFile()
        AddCaisse(AddStore("Paris"), New Date(2026, 3, 2))
        gConfig.FTPPassword = "wrong"
        Dim trigger As New cCaisseClotureTriggerShp1()
        Assert.False(trigger.GenerateCaissesJour(New Date(2026, 3, 2)))
        ' The error names the caisse by its date in the current culture's short format, followed
        ' by the SFTP message.
        Assert.Contains($"Caisse du {New Date(2026, 3, 2):d}:", trigger.ErrorString)
        Assert.Contains("Permission denied", trigger.ErrorString)
        ' The CSV is written to the working folder before the upload, so it remains there when the
        ' upload fails.
        Assert.True(IO.File.Exists(IO.Path.Combine(tempDir, "Paris_20260302.csv")))
        Assert.Empty(Uploaded())
    End Sub

    <Fact>
    Public Sub Upload_SendsTheFileUnderItsNameOrReportsTheError()
        Dim local = IO.Path.Combine(tempDir, "a.csv")
        IO.File.WriteAllText(local, "contenu")
        Dim message As String = ""
        Assert.True(FTPOperations.Upload(local, "upload", message))
        Assert.Equal("contenu", IO.File.ReadAllText(IO.Path.Combine(UploadFolder, "a.csv")))

        ' A remote folder that does not exist makes ChangeDirectory fail, and its SFTP message
        ' comes back in message.
        Assert.False(FTPOperations.Upload(local, "absent", message))
        Assert.Contains("No such file", message)
    End Sub

End Class
