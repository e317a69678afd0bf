' TexteData sends a list of action numbers with a type, while Texte is one text record with
' creation and modification stamps.
Imports System.Runtime.Serialization

<DataContract(Namespace:="")>
Public Class TexteData
    ''' <summary>
    ''' Uses the same nacc key as Texte.NumeroAction but as an array, so the two classes are not
    ''' interchangeable on the wire.
    ''' </summary>
    <DataMember(Name:="nacc")>
    Public Property Nacc As String()
    <DataMember(Name:="type")>
    Public Property Type As String
End Class

<DataContract(Namespace:="")>
Public Class Texte
    <DataMember(Name:="nacc")>
    Public Property NumeroAction As String
    <DataMember(Name:="type")>
    Public Property Type As String
    <DataMember(Name:="texd")>
    Public Property Texte As String
    <DataMember(Name:="dtc8")>
    Public Property DateCreation As String
    <DataMember(Name:="hhc6")>
    Public Property HeureCreation As String
    <DataMember(Name:="dma8")>
    Public Property DateModification As String
    <DataMember(Name:="hhm6")>
    Public Property HeureModification As String
End Class
