' Maps LINQ to SQL entities onto the tables dbo.Critere, dbo.Mod_Crit and dbo.CaisseListeArt. A
' Critere holds an EntitySet of the Mod_Crit rows whose idCrit equals its id. Each Mod_Crit holds
' EntityRefs back to its Critere and to a Model. The two sides of the Critere link are kept in
' step by the Mod_Crit association setters and the attach/detach callbacks that Critere passes to
' its set. Critere and Mod_Crit raise PropertyChanging before and PropertyChanged after each real
' change so a DataContext can track them, and foreign-key ids are copied from the linked entity
' rather than set by hand once that link exists. CaisseListeArt is a flat row with plain setters,
' no change notifications and no column marked as primary key.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping ' Needed for Mapping 

''' <summary>
''' Mapping des critèrs de tailles et couleurs
''' </summary>
<Table(Name:="dbo.Critere")> _
Public Class Critere
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Shared by every Critere: PropertyChanging is always raised with an empty property name, so
    ''' one argument instance is reused instead of allocating a new one for each change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = _
            New PropertyChangingEventArgs(String.Empty)

#Region "Propriétés de Critere"

    Private _id As Integer

    ''' <summary>
    ''' IsDbGenerated with AutoSync.OnInsert means the identity value assigned by SQL Server is read
    ''' back into _id after the row is inserted; a new Critere holds 0 until then.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            ' Notifications fire only on a real change, and PropertyChanging is raised before the
            ' field is written so a listener still sees the old value.
            If Me._id <> value Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    Private _nom As String
   
    ''' <summary>
    ''' CanBeNull:=False matches the NOT NULL column, so nom must hold a value before a new Critere
    ''' is submitted.
    ''' </summary>
    <Column(Storage:="_nom", DbType:="VarChar(30) NOT NULL", CanBeNull:=False)> _
    Public Property nom() As String
        Get
            Return Me._nom
        End Get
        Set(ByVal value As String)
            ' String.Equals accepts Nothing on either side, so going from Nothing to any string,
            ' even an empty one, counts as a change.
            If (String.Equals(Me._nom, value) = False) Then
                Me.SendPropertyChanging()
                Me._nom = value
                Me.SendPropertyChanged("nom")
            End If
        End Set
    End Property

#End Region

#Region "Associations"
    ''' <summary>
    ''' Child rows linked by idCrit; created in the constructor with callbacks that keep each
    ''' child's Critere reference pointing back to this instance.
    ''' </summary>
    Private _Mod_Crit As EntitySet(Of Mod_Crit)

    <Association(Name:="Critere_Mod_Crit", Storage:="_Mod_Crit", ThisKey:="id", OtherKey:="idCrit")> _
    Public Property Mod_Crit() As EntitySet(Of Mod_Crit)
        Get
            Return Me._Mod_Crit
        End Get
        Set(ByVal value As EntitySet(Of Mod_Crit))
            ' Assign replaces the contents of the existing set, not the set object, so the
            ' attach/detach callbacks wired in the constructor still run for the children added or
            ' removed.
            Me._Mod_Crit.Assign(value)
        End Set
    End Property

#End Region

#Region "Si modifiées"
    Public Sub New()
        MyBase.New()

        ' The set must exist before the Mod_Crit setter or any Add runs, since both use _Mod_Crit
        ' directly; the set calls attach_Mod_Crit for each child added and detach_Mod_Crit for
        ' each child removed.
        Me._Mod_Crit = New EntitySet(Of Mod_Crit)(AddressOf attach_Mod_Crit, AddressOf detach_Mod_Crit)

    End Sub

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Protected Overridable Sub SendPropertyChanging()
        ' Raises only when a handler is subscribed; PropertyChangingEvent is the hidden backing
        ' field VB creates for the event.
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            ' Unlike PropertyChanging, this event carries the property name, so listeners can tell
            ' which member changed.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

#End Region

#Region "Attaches"

    ''' <summary>
    ''' Runs when a Mod_Crit is added to this set. Setting entity.Critere re-enters the Mod_Crit
    ''' setter, which either finds this Critere already assigned and stops, or moves the child off
    ''' its old Critere and copies this id into its idCrit.
    ''' </summary>
    Private Sub attach_Mod_Crit(ByVal entity As Mod_Crit)
        Me.SendPropertyChanging()
        entity.Critere = Me
    End Sub

    ''' <summary>
    ''' Runs when a Mod_Crit leaves this set. When the child still points here, clearing
    ''' entity.Critere also sets its idCrit to 0, and DeleteOnNull on the association then marks it
    ''' for deletion. When the child is being moved to another Critere, its reference is already
    ''' Nothing, so the call changes nothing.
    ''' </summary>
    Private Sub detach_Mod_Crit(ByVal entity As Mod_Crit)
        Me.SendPropertyChanging()
        entity.Critere = Nothing
    End Sub

#End Region

End Class

''' <summary>
''' Mapping de toutes les possibilitées tailles ou couleur possibles pour un modèle
''' </summary>
<Table(Name:="dbo.Mod_Crit")> _
Public Class Mod_Crit
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Same shared empty-name argument as in Critere, reused for every PropertyChanging raised by
    ''' any Mod_Crit.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = _
            New PropertyChangingEventArgs(String.Empty)

#Region "Propriétés de Mod_Crit"

    Private _id As Integer

    ''' <summary>
    ''' Database identity, read back after insert exactly as for Critere.id.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            If Me._id <> value Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Foreign key to Model.id; normally filled in by the Model setter rather than written
    ''' directly.
    ''' </summary>
    Private _idMod As Integer

    <Column(Storage:="_idMod", DbType:="Int NOT NULL")> _
    Public Property idMod() As Integer
        Get
            Return Me._idMod
        End Get
        Set(ByVal value As Integer)
            If Me._idMod <> value Then
                ' Once the Model reference has been loaded or assigned, the key can only change
                ' through the Model property. Setting idMod directly at that point throws, which
                ' stops the key and the reference from disagreeing.
                If Me._Model.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If

                Me.SendPropertyChanging()
                Me._idMod = value
                Me.SendPropertyChanged("idMod")
            End If
        End Set
    End Property

    Private _idCrit As Integer

    <Column(Storage:="_idCrit", DbType:="Int NOT NULL")> _
    Public Property idCrit() As Integer
        Get
            Return Me._idCrit
        End Get
        Set(ByVal value As Integer)
            If Me._idCrit <> value Then
                ' Same rule as idMod: after the Critere reference is loaded or assigned, change
                ' the link through Critere instead.
                If Me._Critere.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._idCrit = value
                Me.SendPropertyChanged("idCrit")
            End If
        End Set
    End Property

#End Region

#Region "Si modifiées"

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    ''' <summary>
    ''' Identical in behaviour to Critere.SendPropertyChanging; overridable so a subclass can add
    ''' its own handling.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

#End Region

#Region "Associations"

    ''' <summary>
    ''' EntityRef is a structure, so its default value has no entity and reports
    ''' HasLoadedOrAssignedValue as False.
    ''' </summary>
    Private _Critere As EntityRef(Of Critere)

    ''' <summary>
    ''' DeleteOnNull:=True means a Mod_Crit whose Critere is set to Nothing is deleted on
    ''' SubmitChanges instead of being left with no parent; DeleteRule mirrors the database cascade.
    ''' </summary>
    <Association(Name:="Critere_Mod_Crit", Storage:="_Critere", ThisKey:="idCrit", OtherKey:="id", IsForeignKey:=True, DeleteRule:="CASCADE", DeleteOnNull:=True)> _
    Public Property Critere() As Critere
        Get
            Return Me._Critere.Entity
        End Get
        Set(ByVal value As Critere)
            Dim previousValue As Critere = Me._Critere.Entity
            ' The second test lets a first assignment run even when the value equals the current
            ' one. Example: a new row with idCrit set to 5 and then Critere set to Nothing enters
            ' here because nothing was assigned yet, marks the reference as assigned and resets
            ' idCrit to 0.
            If ((Object.Equals(previousValue, value) = False) OrElse (Me._Critere.HasLoadedOrAssignedValue = False)) Then
                Me.SendPropertyChanging()
                If (Not (previousValue) Is Nothing) Then
                    ' The reference is cleared before the row is removed from the old parent's
                    ' set, so the detach callback that re-enters this setter finds Nothing already
                    ' stored and returns without doing more.
                    Me._Critere.Entity = Nothing
                    previousValue.Mod_Crit.Remove(Me)
                End If
                Me._Critere.Entity = value
                If (Not (value) Is Nothing) Then
                    ' Add runs attach_Mod_Crit, which calls this setter again; the reference
                    ' already holds value at that point, so the inner call stops at the equality
                    ' test.
                    value.Mod_Crit.Add(Me)
                    ' Written to the field directly, which bypasses the idCrit setter's exception
                    ' and raises no idCrit notification; only Critere is announced below.
                    Me._idCrit = value.id
                Else
                    ' Assigning Nothing to an Integer stores 0, so a row with no Critere carries
                    ' idCrit 0.
                    Me._idCrit = Nothing
                End If
                Me.SendPropertyChanged("Critere")
            End If
        End Set
    End Property

    Private _Model As EntityRef(Of Model)

    ''' <summary>
    ''' Same cascade and DeleteOnNull rules as the Critere link, applied to Model through idMod.
    ''' </summary>
    <Association(Name:="Model_Mod_Crit", Storage:="_Model", ThisKey:="idMod", OtherKey:="id", IsForeignKey:=True, DeleteRule:="CASCADE", DeleteOnNull:=True)> _
    Public Property Model() As Model
        Get
            Return Me._Model.Entity
        End Get
        Set(ByVal value As Model)
            Dim previousValue As Model = Me._Model.Entity
            ' Same steps as the Critere setter: clear the old link first, then attach to the new
            ' Model's Mod_Crit set and copy its id into _idMod.
            If ((Object.Equals(previousValue, value) = False) OrElse (Me._Model.HasLoadedOrAssignedValue = False)) Then
                Me.SendPropertyChanging()
                If (Not (previousValue) Is Nothing) Then
                    Me._Model.Entity = Nothing
                    previousValue.Mod_Crit.Remove(Me)
                End If
                Me._Model.Entity = value
                If (Not (value) Is Nothing) Then
                    value.Mod_Crit.Add(Me)
                    Me._idMod = value.id
                Else
                    ' As with idCrit, Nothing stores 0 in the Integer key.
                    Me._idMod = Nothing
                End If
                Me.SendPropertyChanged("Model")
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Both references start in their default state with nothing assigned, so idMod and idCrit can
    ''' still be set directly until a Model or Critere is assigned or loaded.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me._Critere = Nothing
        Me._Model = Nothing
    End Sub

End Class

''' <summary>
''' Plain mapped row: setters only store changed values and raise no notifications, and no column is
''' marked IsPrimaryKey, so LINQ to SQL can read these rows but cannot insert, update or delete them
''' through the context.
''' </summary>
<Table(Name:="dbo.CaisseListeArt")> _
 Public Class CaisseListeArt

#Region "Propriétés de CaisseListeArt"

    Private _idCaisse As Integer
     
    <Column(Storage:="_idCaisse", DbType:="Int NOT NULL")> _
    Public Property idCaisse() As Integer
        Get
            Return Me._idCaisse
        End Get
        Set(ByVal value As Integer)
            ' The comparison only skips redundant writes; with no events raised, it has no other
            ' effect.
            If Me._idCaisse <> value Then
                Me._idCaisse = value
            End If
        End Set
    End Property

    Private _idTicket As Integer
     
    <Column(Storage:="_idTicket", DbType:="Int NOT NULL")> _
    Public Property idTicket() As Integer
        Get
            Return Me._idTicket
        End Get
        Set(ByVal value As Integer)
            If Me._idTicket <> value Then
                Me._idTicket = value
            End If
        End Set
    End Property

    Private _empreinte As String
     
    ''' <summary>
    ''' NVarChar, unlike the other text columns here, so this column holds Unicode text up to 256
    ''' characters.
    ''' </summary>
    <Column(Storage:="_empreinte", DbType:="NVarChar(256)")> _
    Public Property empreinte() As String
        Get
            Return Me._empreinte
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._empreinte, value) = False) Then
                Me._empreinte = value
            End If
        End Set
    End Property

    Private _idArt As Long
     
    ''' <summary>
    ''' BigInt columns map to Long, while Int columns map to Integer.
    ''' </summary>
    <Column(Storage:="_idArt", DbType:="BigInt NOT NULL")> _
    Public Property idArt() As Long
        Get
            Return Me._idArt
        End Get
        Set(ByVal value As Long)
            If Me._idArt <> value Then
                Me._idArt = value
            End If
        End Set
    End Property

    Private _heure As Date
     
    <Column(Storage:="_heure", DbType:="DateTime NOT NULL")> _
    Public Property heure() As Date
        Get
            Return Me._heure
        End Get
        Set(ByVal value As Date)
            If Me._heure <> value Then
                Me._heure = value
            End If
        End Set
    End Property

    Private _PV As Decimal
     
    ''' <summary>
    ''' Decimal(19,2) columns keep two digits after the decimal point.
    ''' </summary>
    <Column(Storage:="_PV", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property PV() As Decimal
        Get
            Return Me._PV
        End Get
        Set(ByVal value As Decimal)
            If Me._PV <> value Then
                Me._PV = value
            End If
        End Set
    End Property

    Private _remise As System.Nullable(Of Decimal)
     
    <Column(Storage:="_remise", DbType:="Decimal(19,2)")> _
    Public Property remise() As System.Nullable(Of Decimal)
        Get
            Return Me._remise
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            ' Nullable Equals treats two empty values as equal and an empty value as different
            ' from any number, including 0, so clearing remise counts as a change.
            If Me._remise.Equals(value) = False Then
                Me._remise = value
            End If
        End Set
    End Property

    Private _Model As String
     
    <Column(Storage:="_Model", DbType:="VarChar(50)")> _
    Public Property Model() As String
        Get
            Return Me._Model
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Model, value) = False) Then
                Me._Model = value
            End If
        End Set
    End Property

    Private _sCat As String
     
    <Column(Storage:="_sCat", DbType:="VarChar(50)")> _
    Public Property sCat() As String
        Get
            Return Me._sCat
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._sCat, value) = False) Then
                Me._sCat = value
            End If
        End Set
    End Property

    Private _Cat As String
     
    <Column(Storage:="_Cat", DbType:="VarChar(50)")> _
    Public Property Cat() As String
        Get
            Return Me._Cat
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Cat, value) = False) Then
                Me._Cat = value
            End If
        End Set
    End Property

    Private _Fourn As String
     
    <Column(Storage:="_Fourn", DbType:="VarChar(32)")> _
    Public Property Fourn() As String
        Get
            Return Me._Fourn
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Fourn, value) = False) Then
                Me._Fourn = value
            End If
        End Set
    End Property

    Private _Coul As String
     
    <Column(Storage:="_Coul", DbType:="VarChar(255)")> _
    Public Property Coul() As String
        Get
            Return Me._Coul
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Coul, value) = False) Then
                Me._Coul = value
            End If
        End Set
    End Property

    Private _Taille As String
     
    <Column(Storage:="_Taille", DbType:="VarChar(10)")> _
    Public Property Taille() As String
        Get
            Return Me._Taille
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Taille, value) = False) Then
                Me._Taille = value
            End If
        End Set
    End Property

    Private _Long As String
     
    ''' <summary>
    ''' Square brackets let the VB keyword Long serve as the property name, and Name:="Long" keeps
    ''' the column name without brackets.
    ''' </summary>
    <Column(Name:="Long", Storage:="_Long", DbType:="VarChar(10)")> _
    Public Property [Long]() As String
        Get
            Return Me._Long
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Long, value) = False) Then
                Me._Long = value
            End If
        End Set
    End Property

    Private _qteStock As System.Nullable(Of Decimal)
     
    ''' <summary>
    ''' Decimal(9,2) allows at most seven digits before the point and two after it.
    ''' </summary>
    <Column(Storage:="_qteStock", DbType:="Decimal(9,2)")> _
    Public Property qteStock() As System.Nullable(Of Decimal)
        Get
            Return Me._qteStock
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            If Me._qteStock.Equals(value) = False Then
                Me._qteStock = value
            End If
        End Set
    End Property

    Private _optionTicket As System.Nullable(Of Integer)
     
    <Column(Storage:="_optionTicket", DbType:="Int")> _
    Public Property optionTicket() As System.Nullable(Of Integer)
        Get
            Return Me._optionTicket
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Me._optionTicket.Equals(value) = False Then
                Me._optionTicket = value
            End If
        End Set
    End Property

    Private _idAncienArticle As System.Nullable(Of Long)
     
    <Column(Storage:="_idAncienArticle", DbType:="BigInt")> _
    Public Property idAncienArticle() As System.Nullable(Of Long)
        Get
            Return Me._idAncienArticle
        End Get
        Set(ByVal value As System.Nullable(Of Long))
            If Me._idAncienArticle.Equals(value) = False Then
                Me._idAncienArticle = value
            End If
        End Set
    End Property

    Private _nom As String
     
    ''' <summary>
    ''' nom is the one text column here declared NOT NULL, so CanBeNull is False, while the other
    ''' text columns accept Nothing.
    ''' </summary>
    <Column(Storage:="_nom", DbType:="VarChar(20) NOT NULL", CanBeNull:=False)> _
    Public Property nom() As String
        Get
            Return Me._nom
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._nom, value) = False) Then
                Me._nom = value
            End If
        End Set
    End Property

    Private _prenom As String
     
    <Column(Storage:="_prenom", DbType:="VarChar(20)")> _
    Public Property prenom() As String
        Get
            Return Me._prenom
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._prenom, value) = False) Then
                Me._prenom = value
            End If
        End Set
    End Property

    Private _idTicketLigne As Long
     
    <Column(Storage:="_idTicketLigne", DbType:="BigInt NOT NULL")> _
    Public Property idTicketLigne() As Long
        Get
            Return Me._idTicketLigne
        End Get
        Set(ByVal value As Long)
            If Me._idTicketLigne <> value Then
                Me._idTicketLigne = value
            End If
        End Set
    End Property

    Private _motifRemise As String
     
    <Column(Storage:="_motifRemise", DbType:="VarChar(30)")> _
    Public Property motifRemise() As String
        Get
            Return Me._motifRemise
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._motifRemise, value) = False) Then
                Me._motifRemise = value
            End If
        End Set
    End Property

    Private _idMod As System.Nullable(Of Integer)
     
    <Column(Storage:="_idMod", DbType:="Int")> _
    Public Property idMod() As System.Nullable(Of Integer)
        Get
            Return Me._idMod
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Me._idMod.Equals(value) = False Then
                Me._idMod = value
            End If
        End Set
    End Property

    Private _quantite As Decimal
     
    <Column(Storage:="_quantite", DbType:="Decimal(9,2) NOT NULL")> _
    Public Property quantite() As Decimal
        Get
            Return Me._quantite
        End Get
        Set(ByVal value As Decimal)
            If Me._quantite <> value Then
                Me._quantite = value
            End If
        End Set
    End Property

    Private _TVA As Decimal
     
    ''' <summary>
    ''' Decimal(5,2) holds values up to 999.99.
    ''' </summary>
    <Column(Storage:="_TVA", DbType:="Decimal(5,2) NOT NULL")> _
    Public Property TVA() As Decimal
        Get
            Return Me._TVA
        End Get
        Set(ByVal value As Decimal)
            If Me._TVA <> value Then
                Me._TVA = value
            End If
        End Set
    End Property

    Private _idVendeur As Integer
     
    <Column(Storage:="_idVendeur", DbType:="Int NOT NULL")> _
    Public Property idVendeur() As Integer
        Get
            Return Me._idVendeur
        End Get
        Set(ByVal value As Integer)
            If Me._idVendeur <> value Then
                Me._idVendeur = value
            End If
        End Set
    End Property

    Private _idFidel As System.Nullable(Of Integer)
     
    <Column(Storage:="_idFidel", DbType:="Int")> _
    Public Property idFidel() As System.Nullable(Of Integer)
        Get
            Return Me._idFidel
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Me._idFidel.Equals(value) = False Then
                Me._idFidel = value
            End If
        End Set
    End Property

    Private _pAchat As Decimal
     
    <Column(Storage:="_pAchat", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property pAchat() As Decimal
        Get
            Return Me._pAchat
        End Get
        Set(ByVal value As Decimal)
            If Me._pAchat <> value Then
                Me._pAchat = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' SmallInt maps to Short, and the column accepts NULL, hence the Nullable type.
    ''' </summary>
    Private _idTypeRemise As System.Nullable(Of Short)
     
    <Column(Storage:="_idTypeRemise", DbType:="SmallInt")> _
    Public Property idTypeRemise() As System.Nullable(Of Short)
        Get
            Return Me._idTypeRemise
        End Get
        Set(ByVal value As System.Nullable(Of Short))
            If Me._idTypeRemise.Equals(value) = False Then
                Me._idTypeRemise = value
            End If
        End Set
    End Property

    Private _idMagStock As System.Nullable(Of Integer)
     
    <Column(Storage:="_idMagStock", DbType:="Int")> _
    Public Property idMagStock() As System.Nullable(Of Integer)
        Get
            Return Me._idMagStock
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Me._idMagStock.Equals(value) = False Then
                Me._idMagStock = value
            End If
        End Set
    End Property

    Private _ModCrit As String
     
    <Column(Storage:="_ModCrit", DbType:="VarChar(255)")> _
    Public Property ModCrit() As String
        Get
            Return Me._ModCrit
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._ModCrit, value) = False) Then
                Me._ModCrit = value
            End If
        End Set
    End Property

    Private _obs As String
     
    <Column(Storage:="_obs", DbType:="VarChar(255)")> _
    Public Property obs() As String
        Get
            Return Me._obs
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._obs, value) = False) Then
                Me._obs = value
            End If
        End Set
    End Property

    Private _detaxeInfo As String
     
    <Column(Storage:="_detaxeInfo", DbType:="VarChar(255)")> _
    Public Property detaxeInfo() As String
        Get
            Return Me._detaxeInfo
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._detaxeInfo, value) = False) Then
                Me._detaxeInfo = value
            End If
        End Set
    End Property

    Private _idPreviousTicket As System.Nullable(Of Integer)
     
    <Column(Storage:="_idPreviousTicket", DbType:="Int")> _
    Public Property idPreviousTicket() As System.Nullable(Of Integer)
        Get
            Return Me._idPreviousTicket
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Me._idPreviousTicket.Equals(value) = False Then
                Me._idPreviousTicket = value
            End If
        End Set
    End Property

    Private _typesReglements As String
     
    ''' <summary>
    ''' VarChar(8000) is the largest fixed length SQL Server allows for a varchar column.
    ''' </summary>
    <Column(Storage:="_typesReglements", DbType:="VarChar(8000)")> _
    Public Property typesReglements() As String
        Get
            Return Me._typesReglements
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._typesReglements, value) = False) Then
                Me._typesReglements = value
            End If
        End Set
    End Property

#End Region

End Class
