Imports System.Runtime.Serialization

<DataContract(Namespace:="")> Public Class LogItems
    <DataMember(Name:="actionssyncherror")> Public Property ActionsSynchError As LogItemAction()

End Class
<DataContract(Namespace:="")> Public Class LogItemAction
    <DataMember(Name:="objet")> Public Property Objet As String
    ''' <summary>
    ''' Stored as text, and LogItemsManager sorts entries by it as strings, so entries sort
    ''' chronologically only when the text order matches the time order.
    ''' </summary>
    <DataMember(Name:="date")> Public Property [Date] As String
    <DataMember(Name:="client")> Public Property Client As String
    <DataMember(Name:="type")> Public Property Type As String
    <DataMember(Name:="fichier")> Public Property Fichier As String
End Class
