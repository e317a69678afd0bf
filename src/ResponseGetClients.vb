''' <summary>
''' Maps a reply holding error text and, under the JSON key result, an array of Client objects.
''' </summary>
<Runtime.Serialization.DataContractAttribute(Namespace:="")> _
Public Class ResponseGetClients

    <Runtime.Serialization.DataMember(Name:="error")> _
    Public Property ResponseError() As String

    <Runtime.Serialization.DataMember(Name:="result")> _
    Public Property Clients() As Client()

End Class
