' Maps the Detail database for LINQ to SQL. The context exposes one Table per entity class plus
' one scalar SQL function, and each class maps a dbo table through Column and Association
' attributes. Entity classes that implement INotifyPropertyChanging raise Changing before a field
' is written and Changed after it, and only when the value really differs. That is how the context
' learns which rows SubmitChanges must update. Caisse and FournMag keep both ends of their link in
' step, using an EntityRef on Caisse and an EntitySet with attach and detach callbacks on
' FournMag. Model drives its Mod_Crit set the same way.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions
Imports System.Reflection

<Global.System.Data.Linq.Mapping.DatabaseAttribute(Name:="Detail")>  _
Partial Public Class dcShp1DataContext
	Inherits System.Data.Linq.DataContext
	
	''' <summary>
	''' One AttributeMappingSource is shared by every instance, so the mapping read from the
	''' attributes below is built once and reused by each new context.
	''' </summary>
	Private Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New System.Data.Linq.Mapping.AttributeMappingSource()
	
	#Region "Extensibility Method Definitions"
	Partial Private Sub OnCreated()
	End Sub
	#End Region
	
	Public Sub New()
		' With no argument, the connection string comes from the DetailConnectionString
		' application setting.
		MyBase.New(My.MySettings.Default.DetailConnectionString, mappingSource)
		OnCreated
	End Sub
	
	Public Sub New(ByVal connection As String)
		' ConfigurationManager opens contexts through this overload with gCxString.
		MyBase.New(connection, mappingSource)
		OnCreated
	End Sub
	
	Public Sub New(ByVal connection As System.Data.IDbConnection)
		MyBase.New(connection, mappingSource)
		OnCreated
	End Sub
	
	Public Sub New(ByVal connection As String, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
		' The parameter shadows the shared field, so the caller's mapping source is used instead
		' of the attribute-based one.
		MyBase.New(connection, mappingSource)
		OnCreated
	End Sub
	
	Public Sub New(ByVal connection As System.Data.IDbConnection, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
		MyBase.New(connection, mappingSource)
		OnCreated
	End Sub
	
	Public ReadOnly Property Version() As System.Data.Linq.Table(Of Version)
		Get
			' GetTable resolves the mapped table for this context. Queries on it run over this
			' context's connection and go through its change tracker.
			Return Me.GetTable(Of Version)
		End Get
	End Property
	
	Public ReadOnly Property Caisse() As System.Data.Linq.Table(Of Caisse)
		Get
			Return Me.GetTable(Of Caisse)
		End Get
	End Property
	
	Public ReadOnly Property FournMag() As System.Data.Linq.Table(Of FournMag)
		Get
			Return Me.GetTable(Of FournMag)
		End Get
	End Property
	
	Public ReadOnly Property Article() As System.Data.Linq.Table(Of Article)
		Get
			Return Me.GetTable(Of Article)
		End Get
	End Property
	
	Public ReadOnly Property StockMag() As System.Data.Linq.Table(Of StockMag)
		Get
			Return Me.GetTable(Of StockMag)
		End Get
	End Property
	
	Public ReadOnly Property Model() As System.Data.Linq.Table(Of Model)
		Get
			Return Me.GetTable(Of Model)
		End Get
	End Property
	
	Public ReadOnly Property Fournisseur() As System.Data.Linq.Table(Of Fournisseur)
		Get
			Return Me.GetTable(Of Fournisseur)
		End Get
	End Property
	
	Public ReadOnly Property SousCategorie() As System.Data.Linq.Table(Of SousCategorie)
		Get
			Return Me.GetTable(Of SousCategorie)
		End Get
	End Property
	
	Public ReadOnly Property Categorie() As System.Data.Linq.Table(Of Categorie)
		Get
			Return Me.GetTable(Of Categorie)
		End Get
	End Property
	
	Public ReadOnly Property couleur() As System.Data.Linq.Table(Of couleur)
		Get
			Return Me.GetTable(Of couleur)
		End Get
	End Property
	
	Public ReadOnly Property Taille() As System.Data.Linq.Table(Of Taille)
		Get
			Return Me.GetTable(Of Taille)
		End Get
	End Property
	
	Public ReadOnly Property StatAchat() As System.Data.Linq.Table(Of StatAchat)
		Get
			Return Me.GetTable(Of StatAchat)
		End Get
	End Property
	
	Public ReadOnly Property LigneLivr() As System.Data.Linq.Table(Of LigneLivr)
		Get
			Return Me.GetTable(Of LigneLivr)
		End Get
	End Property
	
	Public ReadOnly Property LivraisonRetour() As System.Data.Linq.Table(Of LivraisonRetour)
		Get
			Return Me.GetTable(Of LivraisonRetour)
		End Get
	End Property
	
	Public ReadOnly Property Critere() As System.Data.Linq.Table(Of Critere)
		Get
			Return Me.GetTable(Of Critere)
		End Get
	End Property
	
	Public ReadOnly Property Mod_Crit() As System.Data.Linq.Table(Of Mod_Crit)
		Get
			Return Me.GetTable(Of Mod_Crit)
		End Get
	End Property
	
	Public ReadOnly Property CaisseListeArt() As System.Data.Linq.Table(Of CaisseListeArt)
		Get
			Return Me.GetTable(Of CaisseListeArt)
		End Get
	End Property
	
	''' <summary>
	''' IsComposable marks dbo.GetModCritNoms as a scalar function, so a call to it inside a LINQ
	''' query is translated into the generated SQL rather than executed on its own.
	''' </summary>
	<Global.System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.GetModCritNoms",IsComposable:=true)>  _
	Public Function GetModCritNoms(<Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idMod As Global.System.Nullable(Of Integer)) As String
		' ExecuteMethodCall reads the Function and Parameter attributes of this very method to
		' build the call. A NULL result from the server casts to Nothing.
		Return CType(Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod,MethodInfo), idMod).ReturnValue,String)
	End Function
End Class

#Region "Modèles"
''' <summary>
''' Key/value rows keyed by nom. ConfigurationManager keeps its XML in version under its own key.
''' </summary>
<Table(Name:="dbo.Version")>  _
Public Class Version
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	''' <summary>
	''' Changing events carry no property name, so one shared args instance serves every raise. The
	''' tracker only needs to know that the object is about to change.
	''' </summary>
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _nom As String
	
	Private _version As String
	
	''' <summary>
	''' nom is the primary key. LINQ to SQL rejects a changed key on a row it already tracks when
	''' SubmitChanges runs.
	''' </summary>
	<Column(Storage:="_nom", DbType:="VarChar(40) NOT NULL", CanBeNull:=false, IsPrimaryKey:=true)>  _
    Public Property nom() As String
        Get
            Return Me._nom
        End Get
        Set
            ' The shared String.Equals accepts Nothing on either side, and the comparison is
            ' ordinal. For example, "abc" set over "ABC" counts as a change and marks the row
            ' dirty, even where the database collation would treat the two as equal.
            If ((String.Equals(Me._nom, value) = false)) Then
                Me.SendPropertyChanging
                Me._nom = value
                Me.SendPropertyChanged("nom")
            End If
        End Set
    End Property
	
	''' <summary>
	''' Holds the whole serialized cConfig. Because the column is NOT NULL, it must be set before an
	''' insert is submitted.
	''' </summary>
	<Column(Storage:="_version", DbType:="VarChar(MAX) NOT NULL", CanBeNull:=false)>  _
    Public Property version() As String
        Get
            Return Me._version
        End Get
        Set
            If ((String.Equals(Me._version, value) = false)) Then
                Me.SendPropertyChanging
                Me._version = value
                Me.SendPropertyChanged("version")
            End If
        End Set
    End Property
	
    Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	''' <summary>
	''' Must be raised before the field is assigned, so the tracker can keep the original values.
	''' Raised afterwards, the new value would be recorded as the original and the change would be
	''' lost.
	''' </summary>
	Protected Overridable Sub SendPropertyChanging() 
		If ((Me.PropertyChangingEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	''' <summary>
	''' A new args object is built on each call because it carries the property name, such as "nom",
	''' for listeners like data binding.
	''' </summary>
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If ((Me.PropertyChangedEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class

''' <summary>
''' Each row belongs to one FournMag through idMag. The database generates id.
''' </summary>
<Table(Name:="dbo.Caisse")>  _
Public Class Caisse
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _id As Integer
	
	Private _idMag As Integer
	
	Private _date As Date
	
	Private _closed As Boolean
	
	Private _closedTime As System.Nullable(Of Date)
	
	Private _commentaire As String
	
	Private _fondCaisse As Decimal
	
	Private _empreinte As String
	
	Private _remiseEspecesBanque As Decimal
	
	''' <summary>
	''' Holds the related FournMag. It loads on first access when the context allows deferred
	''' loading.
	''' </summary>
	Private _FournMag As EntityRef(Of FournMag)
	
	Public Sub New()
        MyBase.New
        ' Created here so the reference holder exists even for a new Caisse that no context has
        ' attached yet.
        Me._FournMag = New EntityRef(Of FournMag)()
    End Sub
	
	''' <summary>
	''' IsDbGenerated leaves id out of the insert, and AutoSync.OnInsert reads the generated value
	''' back. Until SubmitChanges, a new Caisse has id 0.
	''' </summary>
	<Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			If ((Me._id = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property
	
	<Column(Storage:="_idMag", DbType:="Int NOT NULL")>  _
	Public Property idMag() As Integer
		Get
			Return Me._idMag
		End Get
        Set
            ' The equality check comes first, so writing back the same idMag is always allowed,
            ' even once FournMag is loaded.
            If ((Me._idMag = value) = false) Then
                ' Once the FournMag reference is loaded or assigned, changing idMag directly would
                ' disagree with it, so it throws. For example, a loaded Caisse with idMag 3 whose
                ' FournMag was read throws on idMag = 5. Set FournMag instead.
                If Me._FournMag.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging()
                Me._idMag = value
				Me.SendPropertyChanged("idMag")
			End If
		End Set
	End Property
	
	''' <summary>
	''' The property is bracketed because Date is a VB keyword, and Name maps it to the column date.
	''' </summary>
	<Column(Name:="date", Storage:="_date", DbType:="DateTime NOT NULL")>  _
	Public Property [date]() As Date
		Get
			Return Me._date
		End Get
        Set
            If ((Me._date = value) = false) Then
                Me.SendPropertyChanging()
                Me._date = value
                Me.SendPropertyChanged("date")
            End If
        End Set
	End Property
	
	<Column(Storage:="_closed", DbType:="Bit NOT NULL")>  _
	Public Property closed() As Boolean
		Get
			Return Me._closed
		End Get
		Set
			If ((Me._closed = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._closed = value
				Me.SendPropertyChanged("closed")
			End If
		End Set
	End Property
	
	''' <summary>
	''' Nothing here is NULL in the column.
	''' </summary>
	<Column(Storage:="_closedTime", DbType:="DateTime")>  _
	Public Property closedTime() As System.Nullable(Of Date)
		Get
			Return Me._closedTime
		End Get
		Set
			' Nullable.Equals is used because = on two nullables yields Nothing when either side
			' is Nothing, and the surrounding If would treat that as no change. With Equals, a
			' move from Nothing to a date, or back, raises the events and is saved.
			If (Me._closedTime.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._closedTime = value
				Me.SendPropertyChanged("closedTime")
			End If
		End Set
	End Property
	
	''' <summary>
	''' A nullable column. Text longer than 250 characters is refused by the server when
	''' SubmitChanges runs.
	''' </summary>
	<Column(Storage:="_commentaire", DbType:="VarChar(250)")>  _
	Public Property commentaire() As String
		Get
			Return Me._commentaire
		End Get
		Set
			If ((String.Equals(Me._commentaire, value) = false)) Then
				Me.SendPropertyChanging
				Me._commentaire = value
				Me.SendPropertyChanged("commentaire")
			End If
		End Set
	End Property
	
	''' <summary>
	''' Stored with two decimal places, so 12.345 assigned here is held by the server at that scale,
	''' not as given.
	''' </summary>
	<Column(Storage:="_fondCaisse", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property fondCaisse() As Decimal
		Get
			Return Me._fondCaisse
		End Get
		Set
			If ((Me._fondCaisse = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._fondCaisse = value
				Me.SendPropertyChanged("fondCaisse")
			End If
		End Set
	End Property
	
	''' <summary>
	''' Unlike the other text columns, this one is Unicode and NOT NULL. A new Caisse starts with
	''' Nothing here, so it must be set before insert.
	''' </summary>
	<Column(Storage:="_empreinte", DbType:="NVarChar(256) NOT NULL", CanBeNull:=false)>  _
	Public Property empreinte() As String
		Get
			Return Me._empreinte
		End Get
		Set
			If ((String.Equals(Me._empreinte, value) = false)) Then
				Me.SendPropertyChanging
				Me._empreinte = value
				Me.SendPropertyChanged("empreinte")
			End If
		End Set
	End Property
	
	<Column(Storage:="_remiseEspecesBanque", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property remiseEspecesBanque() As Decimal
		Get
			Return Me._remiseEspecesBanque
		End Get
		Set
			If ((Me._remiseEspecesBanque = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._remiseEspecesBanque = value
				Me.SendPropertyChanged("remiseEspecesBanque")
			End If
		End Set
	End Property
	
	''' <summary>
	''' idMag on this class matches FournMag.id. IsForeignKey marks Caisse as the child side of
	''' FournMag_Caisse.
	''' </summary>
	<Association(Name:="FournMag_Caisse", Storage:="_FournMag", ThisKey:="idMag", OtherKey:="id", IsForeignKey:=true)>  _
	Public Property FournMag() As FournMag
		Get
            Return Me._FournMag.Entity
        End Get
		Set
			Dim previousValue As FournMag = Me._FournMag.Entity
			' The setter also proceeds when nothing is loaded yet, so a first assignment, even of
			' the same object, still wires both sides and sets idMag. Object.Equals compares
			' references here, because FournMag does not override Equals.
			If ((Object.Equals(previousValue, value) = false)  _
						OrElse (Me._FournMag.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If ((previousValue Is Nothing)  _
							= false) Then
					' The reference is cleared before Remove. Remove calls detach_Caisse, which
					' sets FournMag = Nothing and re-enters this setter; with previousValue
					' already Nothing and a value marked as assigned, that nested call does
					' nothing.
					Me._FournMag.Entity = Nothing
					previousValue.Caisse.Remove(Me)
				End If
                ' The reference is assigned before Add. Add calls attach_Caisse, which sets
                ' FournMag = Me again, and the nested call finds an equal, loaded value and
                ' returns without repeating the work.
                Me._FournMag.Entity = value
                If (value Is Nothing) Then
                    ' The key is written through the field, so the idMag setter's exception check
                    ' does not run. Detaching gives idMag 0.
                    Me._idMag = 0
                Else
                    value.Caisse.Add(Me)
                    ' Copied after linking, so if the FournMag has not been inserted yet, idMag is
                    ' 0 at this point.
                    Me._idMag = value.id
                End If

                Me.SendPropertyChanged("FournMag")
			End If
		End Set
	End Property
	
    Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Protected Overridable Sub SendPropertyChanging() 
		If ((Me.PropertyChangingEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If ((Me.PropertyChangedEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class
''' <summary>
''' A supplier or a store; the stores are the rows of type FournisseurType.Magasin.
''' </summary>
<Table(Name:="dbo.FournMag")>  _
Public Class FournMag
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _id As Integer
	
	Private _type As Integer
	
	Private _raison_sociale As String
	
	Private _Caisse As EntitySet(Of Caisse)
	
	Public Sub New()
		MyBase.New
		' The callbacks make adding a Caisse to this set, or removing one, also set that Caisse's
		' FournMag and idMag, so the two sides cannot drift apart.
		Me._Caisse = New EntitySet(Of Caisse)(AddressOf Me.attach_Caisse, AddressOf Me.detach_Caisse)
	End Sub
	
	<Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			If ((Me._id = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property
	
	<Column(Storage:="_type", DbType:="Int NOT NULL")>  _
	Public Property type() As Integer
		Get
			Return Me._type
		End Get
		Set
			If ((Me._type = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._type = value
				Me.SendPropertyChanged("type")
			End If
		End Set
	End Property
	
	''' <summary>
	''' A nullable column of up to 50 characters.
	''' </summary>
	<Column(Storage:="_raison_sociale", DbType:="VarChar(50)")>  _
	Public Property raison_sociale() As String
		Get
			Return Me._raison_sociale
		End Get
		Set
			If ((String.Equals(Me._raison_sociale, value) = false)) Then
				Me.SendPropertyChanging
				Me._raison_sociale = value
				Me.SendPropertyChanged("raison_sociale")
			End If
		End Set
	End Property
	
	''' <summary>
	''' The parent side of FournMag_Caisse. Without IsForeignKey, the key lives on Caisse.idMag.
	''' </summary>
	<Association(Name:="FournMag_Caisse", Storage:="_Caisse", ThisKey:="id", OtherKey:="idMag")>  _
	Public Property Caisse() As EntitySet(Of Caisse)
		Get
			Return Me._Caisse
		End Get
		Set
			' Assign swaps the set's contents for those of value, and each item removed or added
			' passes through detach_Caisse or attach_Caisse. The EntitySet instance itself stays
			' the same.
			Me._Caisse.Assign(value)
		End Set
	End Property
	
    Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Protected Overridable Sub SendPropertyChanging() 
		If ((Me.PropertyChangingEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If ((Me.PropertyChangedEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
	
	Private Sub attach_Caisse(ByVal entity As Caisse)
		' Raising Changing on the parent lets the tracker note it before its child set changes.
		Me.SendPropertyChanging
		' Setting the child's reference runs the Caisse.FournMag setter, which also sets the
		' child's idMag to this id.
		entity.FournMag = Me
	End Sub
	
	Private Sub detach_Caisse(ByVal entity As Caisse)
		Me.SendPropertyChanging
		' The child's idMag becomes 0 through the Caisse.FournMag setter.
		entity.FournMag = Nothing
	End Sub
End Class

''' <summary>
''' Has no change notifications, so the context finds edits by comparing against the values it read.
''' id is not generated by the database, so the caller must set it before insert.
''' </summary>
<Table(Name:="dbo.Article")>  _
Public Class Article
	
	Private _id As Long
	
	Private _codeB_EAN As String
	
	<Column(Storage:="_id", DbType:="BigInt NOT NULL", IsPrimaryKey:=true)>  _
	Public Property id() As Long
		Get
			Return Me._id
		End Get
		Set
			Me._id = value
		End Set
	End Property
	
	''' <summary>
	''' Up to 20 characters, nullable.
	''' </summary>
	<Column(Storage:="_codeB_EAN", DbType:="VarChar(20)")>  _
	Public Property codeB_EAN() As String
		Get
			Return Me._codeB_EAN
		End Get
		Set
			Me._codeB_EAN = value
		End Set
	End Property
End Class

''' <summary>
''' Quantity of one article in one store.
''' </summary>
<Table(Name:="dbo.StockMag")>  _
Public Class StockMag
	
	Private _idMag As Integer
	
	Private _idArt As Long
	
	Private _quantite As Decimal
	
	''' <summary>
	''' idMag and idArt together form the key, so each store and article pair has at most one row.
	''' No association is declared, so related rows are found by query.
	''' </summary>
	<Column(Storage:="_idMag", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
	Public Property idMag() As Integer
		Get
			Return Me._idMag
		End Get
		Set
			Me._idMag = value
		End Set
	End Property
	
	<Column(Storage:="_idArt", DbType:="BigInt NOT NULL", IsPrimaryKey:=true)>  _
	Public Property idArt() As Long
		Get
			Return Me._idArt
		End Get
		Set
			Me._idArt = value
		End Set
	End Property
	
	''' <summary>
	''' Decimal(9,2) allows seven digits before the point, so the largest quantity is 9999999.99.
	''' </summary>
	<Column(Storage:="_quantite", DbType:="Decimal(9,2) NOT NULL")>  _
	Public Property quantite() As Decimal
		Get
			Return Me._quantite
		End Get
		Set
			Me._quantite = value
		End Set
	End Property
End Class

<Table(Name:="dbo.Model")>  _
Public Class Model
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _id As Integer
	
	Private _Mod_Crit As EntitySet(Of Mod_Crit)
	
	Public Sub New()
		MyBase.New
		' The callbacks set Model on each Mod_Crit added to or removed from this set, so the
		' item's link to its Model follows the set.
		Me._Mod_Crit = New EntitySet(Of Mod_Crit)(AddressOf Me.attach_Mod_Crit, AddressOf Me.detach_Mod_Crit)
	End Sub
	
	''' <summary>
	''' Generated by the database and read back on insert, like Caisse.id. A new Model has id 0
	''' before SubmitChanges.
	''' </summary>
	<Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			If ((Me._id = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property
	
	''' <summary>
	''' Mod_Crit rows whose idMod equals this id.
	''' </summary>
	<Association(Name:="Model_Mod_Crit", Storage:="_Mod_Crit", ThisKey:="id", OtherKey:="idMod")>  _
	Public Property Mod_Crit() As EntitySet(Of Mod_Crit)
		Get
			Return Me._Mod_Crit
		End Get
		Set
			' Replaces the set's items, passing each one through attach_Mod_Crit or
			' detach_Mod_Crit.
			Me._Mod_Crit.Assign(value)
		End Set
	End Property
	
    Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Protected Overridable Sub SendPropertyChanging() 
		If ((Me.PropertyChangingEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If ((Me.PropertyChangedEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
	
	Private Sub attach_Mod_Crit(ByVal entity As Mod_Crit)
		Me.SendPropertyChanging
		' Points the added item at this Model.
		entity.Model = Me
	End Sub
	
	Private Sub detach_Mod_Crit(ByVal entity As Mod_Crit)
		Me.SendPropertyChanging
		' Clears the removed item's Model.
		entity.Model = Nothing
	End Sub
End Class

''' <summary>
''' Host tables that no code here reads: mapped only so that the context builds.
''' </summary>
<Table(Name:="dbo.Fournisseur")>  _
Public Class Fournisseur
End Class

<Table(Name:="dbo.SousCategorie")>  _
Public Class SousCategorie
End Class

<Table(Name:="dbo.Categorie")>  _
Public Class Categorie
End Class

<Table(Name:="dbo.couleur")>  _
Public Class couleur
End Class

<Table(Name:="dbo.Taille")>  _
Public Class Taille
End Class

<Table(Name:="dbo.StatAchat")>  _
Public Class StatAchat
End Class

<Table(Name:="dbo.LigneLivr")>  _
Public Class LigneLivr
End Class

''' <summary>
''' Like the classes above, it maps no columns, so nothing in its table can be read or written
''' through it.
''' </summary>
<Table(Name:="dbo.LivraisonRetour")>  _
Public Class LivraisonRetour
End Class
#End Region
