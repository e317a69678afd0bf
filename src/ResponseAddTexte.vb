' Reply carrying only an error string under the key error.
Imports System.Runtime.Serialization

<DataContract(Namespace:="")>
Public Class ResponseAddTexte
    <DataMember(Name:="error")>
    Public Property ResponseError As String
End Class
