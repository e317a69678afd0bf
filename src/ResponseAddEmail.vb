' Reply to adding an email: a success string, an error string, and an Incd result.
Imports System.Runtime.Serialization

<DataContract(Namespace:="")>
Public Class ResponseAddEmail
    <DataMember(Name:="success")>
    Public Property Success As String
    <DataMember(Name:="error")>
    Public Property ResponseError As String
    <DataMember(Name:="result")>
    Public Property Result As Incd

End Class
