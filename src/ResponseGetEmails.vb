' Email list reply: an error string plus an Email array under result.
Imports System.Runtime.Serialization

<DataContract(Namespace:="")>
Public Class ResponseGetEmails
    <DataMember(Name:="error")>
    Public Property ResponseError As String
    <DataMember(Name:="result")>
    Public Property Emails As Email()

End Class
