' Email message contract holding sender, subject, both body forms, recipients and flags.
Imports System.Runtime.Serialization

<DataContract(Namespace:="")>
Public Class Email
    ''' <summary>
    ''' Defaults strings to empty, both flags to False and Importance to Normal; Recipients is left
    ''' Nothing, so callers must check it before iterating, and deserialization bypasses all of
    ''' these defaults.
    ''' </summary>
    Public Sub New()
        'constructor
        Me.MailId = String.Empty
        Me.INCD = String.Empty
        Me.MailFrom = String.Empty
        Me.SenderName = String.Empty
        Me.MailObject = String.Empty
        Me.BodyText = String.Empty
        Me.BodyHtml = String.Empty
        Me.HasData = False
        Me.IsSentEmail = False
        Me.Importance = "Normal"
    End Sub

    <DataMember(Name:="mailid")>
    Public Property MailId As String
    <DataMember(Name:="incd")>
    Public Property INCD As String
    <DataMember(Name:="mailfrom")>
    Public Property MailFrom As String
    <DataMember(Name:="sendername")>
    Public Property SenderName As String
    <DataMember(Name:="recipients")>
    Public Property Recipients As EmailRecipient()
    <DataMember(Name:="object")>
    Public Property MailObject As String
    <DataMember(Name:="bodytext")>
    Public Property BodyText As String
    <DataMember(Name:="bodyhtml")>
    Public Property BodyHtml As String
    <DataMember(Name:="hasdata")>
    Public Property HasData As Boolean
    <DataMember(Name:="issentemail")>
    Public Property IsSentEmail As Boolean
    ''' <summary>
    ''' Importance is free text rather than an enumeration, so any string received is accepted as
    ''' is.
    ''' </summary>
    <DataMember(Name:="importance")>
    Public Property Importance As String
End Class
