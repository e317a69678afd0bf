''' <summary>
''' Maps a reply holding error text and, under the JSON key result, the single Action it returned.
''' </summary>
<Runtime.Serialization.DataContractAttribute(Namespace:="")> _
Public Class ResponseAddAction

    <Runtime.Serialization.DataMember(Name:="error")> _
    Public Property ResponseError() As String

    <Runtime.Serialization.DataMember(Name:="result")> _
    Public Property Action() As Action

End Class
