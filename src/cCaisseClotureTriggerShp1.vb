' Builds one semicolon-separated export per register, listing its sold lines with the stock of
' every store, writes it as UTF-8 to the temp folder and uploads it by FTP. The constructor loads
' the store names and ids once. The public methods pick register ids and call GenerateCaisse for
' each. Failures are collected in errorStr and reported through ErrorString.
Imports Syvoza.slBase

Public Class cCaisseClotureTriggerShp1

    ''' <summary>
    ''' Accumulates upload failures across every call on this instance; it is never cleared.
    ''' </summary>
    Private errorStr As Text.StringBuilder
    ''' <summary>
    ''' Same filter and id order as magIdList, so position i in both lists is the same store; the
    ''' header's store columns depend on this.
    ''' </summary>
    Private magList As List(Of String)
    Private magIdList As List(Of Integer)
    Public ReadOnly Property ErrorString As String
        Get
            Return errorStr.ToString
        End Get
    End Property

    Public Sub New()
        errorStr = New Text.StringBuilder
        Using ctx = New dcShp1DataContext(gCxString)
            magList = (From m In ctx.FournMag Order By m.id Where m.type = FournisseurType.Magasin Select m.raison_sociale).ToList
            magIdList = (From m In ctx.FournMag Order By m.id Where m.type = FournisseurType.Magasin Select m.id).ToList
        End Using
    End Sub

    ''' <summary>
    ''' Matches on calendar day only, so the time part of theDate is ignored. Every register is
    ''' processed even after a failure, and an empty day returns True.
    ''' </summary>
    Public Function GenerateCaissesJour(theDate As Date) As Boolean
        Dim errorsFound As Boolean = False
        Dim idList As List(Of Integer)
        Using ctx = New dcShp1DataContext(gCxString)
            idList = (From c In ctx.Caisse Where c.date.Date = theDate.Date Select c.id).ToList
            For Each id In idList
                If Not GenerateCaisse(id) Then
                    errorsFound = True
                End If
            Next
        End Using
        Return Not errorsFound
    End Function

    ''' <summary>
    ''' Unlike the end bound, startDate is compared with its time of day, so registers earlier that
    ''' same day are skipped.
    ''' </summary>
    Public Function GenerateMultiCaisse(idMag As Integer, startDate As Date, endDate As Date) As Boolean
        Dim errorsFound As Boolean = False
        Dim idList As List(Of Integer)
        Using ctx = New dcShp1DataContext(gCxString)
            ' Both bounds are inclusive; the end bound takes its whole day.
            idList = (From c In ctx.Caisse Where c.idMag = idMag And c.date >= startDate And c.date.Date <= endDate.Date Select c.id).ToList
            For Each id In idList
                If Not GenerateCaisse(id) Then
                    errorsFound = True
                End If
            Next
        End Using
        Return Not errorsFound
    End Function

    ''' <summary>
    ''' Returns False only when the upload fails; exceptions from the queries or the file write
    ''' propagate and stop the caller's loop.
    ''' </summary>
    Private Function GenerateCaisse(idCaisse As Integer) As Boolean
        Dim todayRecord As New Text.StringBuilder
        Dim magName As String
        Dim idMag As Integer
        Dim caisseDate As Date
        Using ctx = New dcShp1DataContext(gCxString)
            todayRecord.AppendLine($"Date;heure;magasin;Annulée;Règlements;EAN;code;Fournisseur;catégorie;s catégorie;modèle;critère;couleur;taille;PA;PVendu;qté;stock;{String.Join(";", magList)}")
            ' First throws when the register id has no row or no matching store.
            Dim caisseInfo = (From c In ctx.Caisse Join m In ctx.FournMag On c.idMag Equals m.id _
                              Where c.id = idCaisse _
                              Select c.date, m.raison_sociale, caisseIdMag = c.idMag).First
            magName = caisseInfo.raison_sociale
            idMag = caisseInfo.caisseIdMag
            caisseDate = caisseInfo.date
            Dim artList = (From cs In ctx.CaisseListeArt Join art In ctx.Article On cs.idArt Equals art.id _
                           Where cs.idCaisse = idCaisse And cs.idMagStock = idMag
                           Select art.codeB_EAN, cs.idArt, cs.Fourn, cs.Cat, cs.sCat, cs.Model, cs.ModCrit,
                           cs.Coul, cs.Taille, cs.pAchat, cs.PV, cs.quantite, cs.qteStock, cs.heure, cs.optionTicket, cs.typesReglements)
            ' This stays an unexecuted query, so each article's filter below runs it again against
            ' the database.
            Dim allStock = (From s In ctx.StockMag Order By s.idMag Select s.idArt, stockIdMag = s.idMag, s.quantite)
            Dim stockInfoList As List(Of String)
            For Each aL In artList
                ' One column per store of the header, empty where the store has no stock row.
                Dim artStock = (From x In allStock Where x.idArt = aL.idArt Select x.stockIdMag, quantite = x.quantite.ToString).ToDictionary(Function(x) x.stockIdMag, Function(x) x.quantite)
                ' With magIdList {3,5,8} and stock 4 at store 3 and 7 at store 8, the columns
                ' become "4;;7".
                stockInfoList = (From i In magIdList Select If(artStock.ContainsKey(i), artStock(i), "")).ToList
                ' Bit 2 marks a cancelled line, so optionTicket 6 gives "O" and 5 gives "".
                Dim isCancelled = If((aL.optionTicket And 2).Value <> 0, "O", "")
                Dim regl As String = String.Join(",", aL.typesReglements.Split(","c).Select(Function(id) Utils.GetTypeReglStr(CType(CInt(id), TypeRegl), False)))
                ' Semicolons in ModCrit become "/" so the value cannot shift the following
                ' columns.
                Dim codeLine = String.Format("{0:dd/MM/yyyy};{1:HH:mm:ss};", caisseDate, aL.heure) _
                               & $"{magName};{isCancelled};{regl};" _
                               & $"{aL.codeB_EAN};{aL.idArt};{aL.Fourn};" _
                               & $"{aL.Cat};{aL.sCat};{aL.Model};{If(aL.ModCrit, "").Replace(";", "/")};" _
                               & $"{aL.Coul};{aL.Taille};{aL.pAchat};{aL.PV};{aL.quantite};" _
                               & $"{aL.qteStock};" _
                               & $"{String.Join(";", stockInfoList)}"
                todayRecord.AppendLine(codeLine)
            Next
            ' Two registers of the same store on the same day write to the same file name, and the
            ' later one overwrites the earlier.
            Dim fileName As String = $"{tempDir}\{magName}_{caisseDate:yyyyMMdd}.csv"
            IO.File.WriteAllText(fileName, todayRecord.ToString, System.Text.Encoding.UTF8)
            Dim uplMessage As String = ""
            If Not FTPOperations.Upload(fileName, gConfig.FTPUploadDirectory, uplMessage) Then
                errorStr.AppendLine($"Caisse du {caisseDate:d}:")
                errorStr.AppendLine(uplMessage)
                Return False
            End If
            Return True
        End Using
    End Function


End Class
