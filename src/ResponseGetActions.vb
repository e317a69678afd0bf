''' <summary>
''' Maps a reply holding error text and, under the JSON key result, the Action array it listed.
''' </summary>
<Runtime.Serialization.DataContractAttribute(Namespace:="")> _
Public Class ResponseGetActions

    <Runtime.Serialization.DataMember(Name:="error")> _
    Public Property ResponseError() As String

    <Runtime.Serialization.DataMember(Name:="result")> _
    Public Property Actions() As Action()

End Class
