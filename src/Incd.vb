' Wraps a single incd string, used as the result of ResponseAddEmail.
Imports System.Runtime.Serialization

<DataContract(Namespace:="")>
Public Class Incd
    <DataMember(Name:="incd")>
    Public Property Incd As String

End Class
