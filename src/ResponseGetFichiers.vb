''' <summary>
''' Maps a reply holding error text and, under the JSON key result, an array of Fichier objects.
''' </summary>
<Runtime.Serialization.DataContractAttribute(Namespace:="")> _
Public Class ResponseGetFichiers

    <Runtime.Serialization.DataMember(Name:="error")> _
    Public Property ResponseError() As String

    <Runtime.Serialization.DataMember(Name:="result")> _
    Public Property Fichiers() As Fichier()

End Class
