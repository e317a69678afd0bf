' Data contracts for actions. ActionData carries a start and end date pair, Actions wraps an array
' of Action under the key actions, and Action is a single record whose properties map to short
' wire keys. The namespace is empty, so the serialized names are the bare keys given in each
' DataMember.
Imports System.Runtime.Serialization

<DataContract(Namespace:="")>
Public Class ActionData
    ''' <summary>
    ''' Both dates start as empty strings so objects built in code never hold Nothing; a
    ''' DataContract serializer does not run this constructor when deserializing, so a missing key
    ''' still leaves Nothing.
    ''' </summary>
    Public Sub New()
        'constructor
        Me.DateDebut = String.Empty
        Me.DateFin = String.Empty
    End Sub
    <DataMember(Name:="datedebut")>
    Public Property DateDebut As String
    <DataMember(Name:="datefin")>
    Public Property DateFin As String
End Class

<DataContract(Namespace:="")>
Public Class Actions
    <DataMember(Name:="actions")>
    Public Property Actions As Action()

End Class

<DataContract(Namespace:="")>
Public Class Action
    ''' <summary>
    ''' Gives every property an empty or False default for records created locally; deserialized
    ''' instances skip this constructor and keep Nothing for absent keys.
    ''' </summary>
    Public Sub New()
        'constructor
        Me.NumAction = String.Empty
        Me.NumClient = String.Empty
        Me.CodeRepresentant = String.Empty
        Me.DREL = String.Empty
        Me.CodeAction = String.Empty
        Me.DateDebut = String.Empty
        Me.DateFin = String.Empty
        Me.HeureDebut = String.Empty
        Me.HeureFin = String.Empty
        Me.ObjetRelance = String.Empty
        Me.Text = String.Empty
        Me.UTIC = String.Empty
        Me.IdentifiantUnique = String.Empty
        Me.DateModification = String.Empty
        Me.HeureModification = String.Empty
        Me.Entp = String.Empty
        Me.EstSynchronisee = False
        Me.IdTemporaire = String.Empty
    End Sub

    <DataMember(Name:="nacc")>
    Public Property NumAction As String
    <DataMember(Name:="ncli")>
    Public Property NumClient As String
    <DataMember(Name:="crep")>
    Public Property CodeRepresentant As String
    <DataMember(Name:="drel")>
    Public Property DREL As String
    <DataMember(Name:="pact")>
    Public Property CodeAction As String
    <DataMember(Name:="dacd")>
    Public Property DateDebut As String
    <DataMember(Name:="dacf")>
    Public Property DateFin As String
    <DataMember(Name:="hhdb")>
    Public Property HeureDebut As String
    <DataMember(Name:="hhfn")>
    Public Property HeureFin As String
    <DataMember(Name:="obrl")>
    Public Property ObjetRelance As String
    <DataMember(Name:="text")>
    Public Property Text As String
    <DataMember(Name:="utic")>
    Public Property UTIC As String
    <DataMember(Name:="iduniq")>
    Public Property IdentifiantUnique As String
    <DataMember(Name:="dma8")>
    Public Property DateModification As String
    <DataMember(Name:="hhm6")>
    Public Property HeureModification As String
    <DataMember(Name:="entp")>
    Public Property Entp As String
    ''' <summary>
    ''' EstSynchronisee and IdTemporaire carry no DataMember attribute, so the serializer ignores
    ''' them and they live only in memory.
    ''' </summary>
    Public Property EstSynchronisee As Boolean
    Public Property IdTemporaire As String

End Class
