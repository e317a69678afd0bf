' Update reply whose error and result are both plain strings.
Imports System.Runtime.Serialization

<DataContract(Namespace:="")>
Public Class ResponseUpdateEmail
    <DataMember(Name:="error")>
    Public Property ResponseError As String
    <DataMember(Name:="result")>
    Public Property Result As String

End Class
