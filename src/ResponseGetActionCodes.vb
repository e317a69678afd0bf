' Declares the reply shape whose JSON key result holds an array of ActionCode objects, alongside
' the error text.
Imports System.Runtime.Serialization

<Runtime.Serialization.DataContractAttribute(Namespace:="")> _
Public Class ResponseGetActionCodes

    <Runtime.Serialization.DataMember(Name:="error")> _
    Public Property ResponseError() As String

    <Runtime.Serialization.DataMember(Name:="result")> _
    Public Property ActionCodes() As ActionCode()

End Class
