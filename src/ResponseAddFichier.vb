''' <summary>
''' Maps a reply whose only mapped field is the error text.
''' </summary>
<Runtime.Serialization.DataContractAttribute(Namespace:="")> _
Public Class ResponseAddFichier

    <Runtime.Serialization.DataMember(Name:="error")> _
    Public Property ResponseError() As String

End Class
