' The library's globals (gConfig, gCxString) are shared: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The database behind the SQL Server stand-in, as the library's own setting names it.
''' </summary>
Module TestDb
    Public ReadOnly CxString As String = New dcShp1DataContext().Connection.ConnectionString

    ''' <summary>
    ''' Empties the host tables and points the library at the database.
    ''' </summary>
    Public Sub Reset()
        gCxString = CxString
        Using dc As New dcShp1DataContext(CxString)
            For Each table In {"Version", "Caisse", "FournMag", "Article", "StockMag", "Model", "Critere", "Mod_Crit", "CaisseListeArt"}
                dc.ExecuteCommand($"DELETE FROM [dbo].[{table}]")
            Next
        End Using
    End Sub
End Module
