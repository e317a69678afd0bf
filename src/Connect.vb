' Defines three data contracts made only of string properties, which the data contract serializers
' write and read under the names given in each DataMember attribute rather than under the property
' names. Tache carries one task record as sixteen text fields. GetCalendrier carries five text
' fields, including a start and an end date. EmailRecipient carries an address, a name and a type.
' The classes hold no logic and don't reference one another, so callers must format and parse
' every value themselves.
Imports System.Runtime.Serialization
Imports Microsoft.Office.Interop.Outlook

''' <summary>
''' Namespace:="" removes the default contract namespace, so members are written with bare names
''' such as numero_ordre. No DataMember sets an Order, so the serializer writes members
''' alphabetically by wire name, not in declaration order.
''' </summary>
<DataContract(Namespace:="")>
Public Class Tache
    ''' <summary>
    ''' Every backing field starts as String.Empty, so an instance built with New serializes empty
    ''' text rather than null for any property never set. The data contract serializers don't run
    ''' constructors or field initializers when reading, so a member absent from the input stays
    ''' Nothing.
    ''' </summary>
    Private _NumeroOrdre As String = String.Empty
    Private _Matricule As String = String.Empty
    Private _DateDebut As String = String.Empty
    Private _NumeroOperation As String = String.Empty
    Private _Operation As String = String.Empty
    Private _NumeroAffaire As String = String.Empty
    Private _Affaire As String = String.Empty
    Private _NumeroTache As String = String.Empty
    Private _Libelle As String = String.Empty
    Private _Client As String = String.Empty
    Private _HeureDebut As String = String.Empty
    Private _HeureFin As String = String.Empty
    Private _Lieu As String = String.Empty
    Private _Fait As String = String.Empty
    Private _AFacturer As String = String.Empty
    Private _Commentaire As String = String.Empty
    <DataMember(Name:="numero_ordre")> _
    Public Property NumeroOrdre() As String
        Get
            Return Me._NumeroOrdre
        End Get
        Set(ByVal value As String)
            Me._NumeroOrdre = value
        End Set
    End Property

    <DataMember(Name:="matricule")> _
    Public Property Matricule() As String
        Get
            Return Me._Matricule
        End Get
        Set(ByVal value As String)
            Me._Matricule = value
        End Set
    End Property

    ''' <summary>
    ''' The wire name date_debut8 differs from the property name and from GetCalendrier's datedebut.
    ''' Incoming data must use this exact key for its value to reach DateDebut.
    ''' </summary>
    <DataMember(Name:="date_debut8")> _
    Public Property DateDebut() As String
        Get
            Return Me._DateDebut
        End Get
        Set(ByVal value As String)
            Me._DateDebut = value
        End Set
    End Property
    <DataMember(Name:="numero_operation")> _
    Public Property NumeroOperation() As String
        Get
            Return Me._NumeroOperation
        End Get
        Set(ByVal value As String)
            Me._NumeroOperation = value
        End Set
    End Property
    <DataMember(Name:="operation")> _
    Public Property Operation() As String
        Get
            Return Me._Operation
        End Get
        Set(ByVal value As String)
            Me._Operation = value
        End Set
    End Property
    <DataMember(Name:="numero_affaire")> _
    Public Property NumeroAffaire() As String
        Get
            Return Me._NumeroAffaire
        End Get
        Set(ByVal value As String)
            Me._NumeroAffaire = value
        End Set
    End Property
    <DataMember(Name:="affaire")> _
    Public Property Affaire() As String
        Get
            Return Me._Affaire
        End Get
        Set(ByVal value As String)
            Me._Affaire = value
        End Set
    End Property
    <DataMember(Name:="numero_tache")> _
    Public Property NumeroTache() As String
        Get
            Return Me._NumeroTache
        End Get
        Set(ByVal value As String)
            Me._NumeroTache = value
        End Set
    End Property
    ''' <summary>
    ''' Libelle travels under the key tache, not libelle. Renaming either side without the other
    ''' stops the value from round-tripping.
    ''' </summary>
    <DataMember(Name:="tache")> _
    Public Property Libelle() As String
        Get
            Return Me._Libelle
        End Get
        Set(ByVal value As String)
            Me._Libelle = value
        End Set
    End Property
    <DataMember(Name:="client")> _
    Public Property Client() As String
        Get
            Return Me._Client
        End Get
        Set(ByVal value As String)
            Me._Client = value
        End Set
    End Property

    ''' <summary>
    ''' Start and end times are plain text, so no format and no order between HeureDebut and
    ''' HeureFin is checked here.
    ''' </summary>
    <DataMember(Name:="heure_debut")> _
    Public Property HeureDebut() As String
        Get
            Return Me._HeureDebut
        End Get
        Set(ByVal value As String)
            Me._HeureDebut = value
        End Set
    End Property

    <DataMember(Name:="heure_fin")> _
    Public Property HeureFin() As String
        Get
            Return Me._HeureFin
        End Get
        Set(ByVal value As String)
            Me._HeureFin = value
        End Set
    End Property

    <DataMember(Name:="lieu")> _
    Public Property Lieu() As String
        Get
            Return Me._Lieu
        End Get
        Set(ByVal value As String)
            Me._Lieu = value
        End Set
    End Property
    ''' <summary>
    ''' Fait and AFacturer are strings rather than Booleans, so whatever encoding the other side
    ''' uses passes through unchanged.
    ''' </summary>
    <DataMember(Name:="fait")> _
    Public Property Fait() As String
        Get
            Return Me._Fait
        End Get
        Set(ByVal value As String)
            Me._Fait = value
        End Set
    End Property
    <DataMember(Name:="a_facturer")> _
    Public Property AFacturer() As String
        Get
            Return Me._AFacturer
        End Get
        Set(ByVal value As String)
            Me._AFacturer = value
        End Set
    End Property

    <DataMember(Name:="commentaire")> _
    Public Property Commentaire() As String
        Get
            Return Me._Commentaire
        End Get
        Set(ByVal value As String)
            Me._Commentaire = value
        End Set
    End Property

End Class

''' <summary>
''' GetCalendrier holds the fields of a calendar request. As in Tache, every member is a string with
''' an empty default and a lowercase wire name.
''' </summary>
<DataContract(Namespace:="")>
Public Class GetCalendrier
    Private _APPL As String = String.Empty
    Private _NDOS As String = String.Empty
    Private _User As String = String.Empty
    Private _DateFin As String = String.Empty
    Private _DateDebut As String = String.Empty

    <DataMember(Name:="appl")> _
    Public Property APPL() As String
        Get
            Return Me._APPL
        End Get
        Set(ByVal value As String)
            Me._APPL = value
        End Set
    End Property

    <DataMember(Name:="ndos")> _
    Public Property NDOS() As String
        Get
            Return Me._NDOS
        End Get
        Set(ByVal value As String)
            Me._NDOS = value
        End Set
    End Property

    <DataMember(Name:="user")> _
    Public Property User() As String
        Get
            Return Me._User
        End Get
        Set(ByVal value As String)
            Me._User = value
        End Set
    End Property

    ''' <summary>
    ''' DateFin and DateDebut are unvalidated strings, so nothing here makes the start come before
    ''' the end.
    ''' </summary>
    <DataMember(Name:="datefin")> _
    Public Property DateFin() As String
        Get
            Return Me._DateFin
        End Get
        Set(ByVal value As String)
            Me._DateFin = value
        End Set
    End Property

    <DataMember(Name:="datedebut")> _
    Public Property DateDebut() As String
        Get
            Return Me._DateDebut
        End Get
        Set(ByVal value As String)
            Me._DateDebut = value
        End Set
    End Property

End Class

''' <summary>
''' EmailRecipient maps one recipient to the address, name and type keys.
''' </summary>
<DataContract(Namespace:="")>
Public Class EmailRecipient
    Private _Adress As String = String.Empty
    Private _Name As String = String.Empty
    Private _Type As String = String.Empty

    ''' <summary>
    ''' The property is spelled Adress but its wire key is address, so serialized data uses the key
    ''' address.
    ''' </summary>
    <DataMember(Name:="address")> _
    Public Property Adress() As String
        Get
            Return Me._Adress
        End Get
        Set(ByVal value As String)
            Me._Adress = value
        End Set
    End Property

    <DataMember(Name:="name")> _
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            Me._Name = value
        End Set
    End Property

    <DataMember(Name:="type")> _
    Public Property Type() As String
        Get
            Return Me._Type
        End Get
        Set(ByVal value As String)
            Me._Type = value
        End Set
    End Property

End Class
