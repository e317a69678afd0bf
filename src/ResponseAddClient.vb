''' <summary>
''' Maps a reply that carries only an error field, with no result.
''' </summary>
<Runtime.Serialization.DataContractAttribute(Namespace:="")> _
Public Class ResponseAddClient

    <Runtime.Serialization.DataMember(Name:="error")> _
    Public Property ResponseError() As String

End Class
