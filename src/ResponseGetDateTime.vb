' Declares a reply whose result is an object with separate date and time strings, plus the error
' text.
Imports System.Runtime.Serialization

<Runtime.Serialization.DataContractAttribute(Namespace:="")> _
Public Class ResponseGetDateTime

    <Runtime.Serialization.DataMember(Name:="error")> _
    Public Property ResponseError() As String

    <Runtime.Serialization.DataMember(Name:="result")> _
    Public Property ResultDateTime() As ResultDateTime

End Class

<Runtime.Serialization.DataContractAttribute(Namespace:="")> _
Public Class ResultDateTime

    ''' <summary>
    ''' Initializers apply only with New; the serializer skips constructors, so a missing key leaves
    ''' Nothing here.
    ''' </summary>
    <Runtime.Serialization.DataMember(Name:="date")> _
    Public Property [Date] As String = String.Empty

    <Runtime.Serialization.DataMember(Name:="time")> _
    Public Property Time As String = String.Empty

End Class
