' File payload tied to an action and a client through the same nacc and ncli keys that Action
' uses; the constructor empties each string so new instances serialize empty values rather than
' null.
Imports System.Runtime.Serialization

<DataContract(Namespace:="")>
Public Class Fichier
    Public Sub New()
        'constructor
        Me.Data = String.Empty
        Me.Chem = String.Empty
        Me.Filename = String.Empty
        Me.NumAction = String.Empty
        Me.NumClient = String.Empty
    End Sub
    <DataMember(Name:="data")>
    Public Property Data As String
    <DataMember(Name:="chem")>
    Public Property Chem As String
    <DataMember(Name:="filename")>
    Public Property Filename As String
    <DataMember(Name:="nacc")>
    Public Property NumAction As String
    <DataMember(Name:="ncli")>
    Public Property NumClient As String

End Class
