' Calendar reply: an error string plus a Tache array read from key result.
Imports System.Runtime.Serialization

<DataContract(Namespace:="")>
Public Class ResponseGetCalendrier
    <DataMember(Name:="error")>
    Public Property ResponseError As String
    <DataMember(Name:="result")>
    Public Property Taches As Tache()

End Class
