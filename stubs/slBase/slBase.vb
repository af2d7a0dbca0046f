' Stand-in for the maker's base library Syvoza.slBase, which can't be had here: only the types and
' members that extShp1DataOperations calls.

''' <summary>
''' Kind of a FournMag row (column type).
''' </summary>
Public Enum FournisseurType
    Fournisseur = 0
    Magasin = 1
End Enum

''' <summary>
''' Payment kinds, stored by id in CaisseListeArt.typesReglements.
''' </summary>
Public Enum TypeRegl
    Especes = 1
    Cheque = 2
    CarteBancaire = 3
    Avoir = 4
End Enum

Public Class Utils
    ''' <summary>
    ''' The payment kind's name; abrege gives the short form.
    ''' </summary>
    Public Shared Function GetTypeReglStr(type As TypeRegl, abrege As Boolean) As String
        Select Case type
            Case TypeRegl.Especes : Return If(abrege, "ESP", "Espèces")
            Case TypeRegl.Cheque : Return If(abrege, "CHQ", "Chèque")
            Case TypeRegl.CarteBancaire : Return If(abrege, "CB", "Carte bancaire")
            Case TypeRegl.Avoir : Return If(abrege, "AV", "Avoir")
            Case Else : Return type.ToString()
        End Select
    End Function
End Class
