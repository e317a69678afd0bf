Imports System.Runtime.Serialization

''' <summary>
''' An empty namespace keeps the serialized member names exactly as code and libelle.
''' </summary>
<DataContract(Namespace:="")> Public Class ActionCodeData
    <DataMember(Name:="code")> Public Property Code As String
    <DataMember(Name:="libelle")> Public Property Libelle As String

End Class
