Imports System.Runtime.Serialization

''' <summary>
''' Every property defaults to String.Empty, so a newly constructed instance serializes empty
''' strings rather than null values.
''' </summary>
<DataContract(Namespace:="")> Public Class UpdateMailData
    <DataMember(Name:="mailid")> Public Property MailId As String = String.Empty
    <DataMember(Name:="incd")> Public Property INCD As String = String.Empty
    <DataMember(Name:="filename")> Public Property Filename As String = String.Empty
    <DataMember(Name:="path")> Public Property Path As String = String.Empty
    <DataMember(Name:="data")> Public Property Data As String = String.Empty
    <DataMember(Name:="type")> Public Property Type As String = String.Empty
End Class
