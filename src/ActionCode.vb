' Serializable pair of a code and a label, read from keys paco and pali.
Imports System.Runtime.Serialization

<DataContract(Namespace:="")>
Public Class ActionCode
    <DataMember(Name:="paco")>
    Public Property Code As String
    <DataMember(Name:="pali")>
    Public Property Libelle As String

End Class
