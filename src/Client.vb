' Client record mapped from short wire keys, sharing crep, ncli, dma8 and hhm6 with Action. There
' is no constructor, so every property stays Nothing until it is set or filled by deserialization,
' and Encours is kept as a string rather than a number.
Imports System.Runtime.Serialization

<DataContract(Namespace:="")>
Public Class Client
    <DataMember(Name:="crep")>
    Public Property CodeRepresentant As String
    <DataMember(Name:="ncli")>
    Public Property NumClient As String
    <DataMember(Name:="rssc")>
    Public Property RSSC As String
    <DataMember(Name:="adr1")>
    Public Property Adresse1 As String
    <DataMember(Name:="adr2")>
    Public Property Adresse2 As String
    <DataMember(Name:="cpos")>
    Public Property CodePostale As String
    <DataMember(Name:="vill")>
    Public Property Ville As String
    <DataMember(Name:="emai")>
    Public Property Email As String
    <DataMember(Name:="telp")>
    Public Property Telephone As String
    <DataMember(Name:="mten")>
    Public Property Encours As String
    <DataMember(Name:="hhm6")>
    Public Property HeureModification As String
    <DataMember(Name:="dma8")>
    Public Property DateModification As String

End Class
