Imports System.Data.Linq

Public Class DataContextTests

    <Fact>
    Public Sub NewDataContext_OpensTheDatabaseThatTheSettingNames()
        Reset()
        Using dc As New dcShp1DataContext()
            ' After Reset, Version is empty, and the parameterless constructor reaches the Detail
            ' database named in the library's settings rather than CxString.
            Assert.Equal(0, dc.Version.Count())
            Assert.Equal("Detail", dc.Connection.Database)
        End Using
    End Sub

    <Fact>
    Public Sub GetModCritNoms_JoinsTheModelsCriterionNames()
        Reset()
        Using dc As New dcShp1DataContext(CxString)
            Dim model As New Model
            model.Mod_Crit.Add(New Mod_Crit With {.Critere = New Critere With {.nom = "Rouge"}})
            model.Mod_Crit.Add(New Mod_Crit With {.Critere = New Critere With {.nom = "XL"}})
            dc.Model.InsertOnSubmit(model)
            dc.SubmitChanges()
            ' Criterion names are joined with semicolons in the order the links were added; a
            ' Nothing id gives Nothing rather than an empty string.
            Assert.Equal("Rouge;XL", dc.GetModCritNoms(model.id))
            Assert.Null(dc.GetModCritNoms(Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub ModCrit_LinksBothKeysAndIsDeletedWhenRemoved()
        Reset()
        Dim link As New Mod_Crit
        Using dc As New dcShp1DataContext(CxString)
            Dim model As New Model
            Dim critere As New Critere With {.nom = "Bleu"}
            dc.Model.InsertOnSubmit(model)
            dc.Critere.InsertOnSubmit(critere)
            dc.SubmitChanges()
            ' The link is only added to the two parents' collections. At SubmitChanges those
            ' associations fill idCrit and idMod and insert the row, and its id comes back from
            ' the database, hence non-zero.
            critere.Mod_Crit.Add(link)
            model.Mod_Crit.Add(link)
            dc.SubmitChanges()
            Assert.NotEqual(0, link.id)
            Dim row = dc.Mod_Crit.Single()
            Assert.Equal({model.id, critere.id}, {row.idMod, row.idCrit})

            ' Removing the link from just one parent's collection is enough for the next
            ' SubmitChanges to delete its row.
            critere.Mod_Crit.Remove(link)
            dc.SubmitChanges()
            Assert.Equal(0, dc.Mod_Crit.Count())
        End Using
    End Sub

    <Fact>
    Public Sub Caisse_TakesItsStoresIdAndJoinsItsSet()
        Reset()
        Using dc As New dcShp1DataContext(CxString)
            Dim store As New FournMag With {.type = 1, .raison_sociale = "Lyon"}
            dc.FournMag.InsertOnSubmit(store)
            dc.SubmitChanges()
            Dim caisse As New Caisse With {.date = New Date(2026, 3, 2), .empreinte = "e", .FournMag = store}
            ' Assigning FournMag adds the caisse to the store's Caisse set and copies the store id
            ' into idMag before anything is submitted.
            Assert.Contains(caisse, store.Caisse)
            Assert.Equal(store.id, caisse.idMag)
            dc.SubmitChanges()
            ' Once the FournMag association is loaded, LINQ to SQL forbids changing the foreign
            ' key directly.
            Assert.Throws(Of ForeignKeyReferenceAlreadyHasValueException)(Sub() caisse.idMag = store.id + 1)
        End Using
        ' A second context reads back from the database rather than from the first one's cache.
        Using dc As New dcShp1DataContext(CxString)
            Dim saved = dc.Caisse.Single()
            Assert.Equal(saved.idMag, saved.FournMag.id)
            Assert.Equal("Lyon", saved.FournMag.raison_sociale)
            Dim changed As New List(Of String)
            AddHandler saved.PropertyChanged, Sub(sender, e) changed.Add(e.PropertyName)
            saved.date = New Date(2026, 3, 3)
            ' Only the property actually set raises PropertyChanged, and it does so once.
            Assert.Equal({"date"}, changed)
        End Using
    End Sub

End Class
