Imports System.Runtime.Serialization

<DataContract(Namespace:="")> Public Class UserSettingsData

    ''' <summary>
    ''' Sets the text fields to String.Empty. EmailsMoveAfterSaveInEurekaFolder is not set here and
    ''' stays Nothing.
    ''' </summary>
    Public Sub New()
        User = String.Empty
        Password = String.Empty
        Host = String.Empty
        Port = String.Empty
        MainLibrary = String.Empty
        TachesAPPL = String.Empty
        TachesNDOS = String.Empty
    End Sub
    <DataMember(Name:="user")> Public Property [User] As String
    <DataMember(Name:="password")> Public Property [Password] As String
    <DataMember(Name:="host")> Public Property [Host] As String
    <DataMember(Name:="port")> Public Property [Port] As String
    <DataMember(Name:="mainlibrary")> Public Property MainLibrary As String
    ''' <summary>
    ''' An unset range defaults to synch15Days, the enum's zero value.
    ''' </summary>
    <DataMember(Name:="synchronizationrange")> Public Property SynchronizationRange As SynchronizationRange
    <DataMember(Name:="updateinterval")> Public Property UpdateInterval As Integer
    <DataMember(Name:="synchronizeactions")> Public Property ActionsSynchronize As Boolean
    <DataMember(Name:="taches_appl")> Public Property TachesAPPL As String
    <DataMember(Name:="taches_ndos")> Public Property TachesNDOS As String
    <DataMember(Name:="taches_synchronize")> Public Property TachesSynchronize As Boolean
    <DataMember(Name:="taches_synchronizationrange")> Public Property TachesSynchronizationRange As SynchronizationRange
    ''' <summary>
    ''' Combines SettingsFlags bits; for example, CRM Or ActionsCommerciales gives 5, and zero means
    ''' no flag is set.
    ''' </summary>
    <DataMember(Name:="flags")> Public Property Flags As SettingsFlags
    <DataMember(Name:="emails_moveaftersaveineureka")> Public Property EmailsMoveAfterSaveInEureka As Boolean
    <DataMember(Name:="emails_moveaftersaveineurekafolder")> Public Property EmailsMoveAfterSaveInEurekaFolder As String
    <DataMember(Name:="emails_openaftersaveineureka")> Public Property EmailsOpenAfterSaveInEureka As Boolean
End Class

''' <summary>
''' Members take the implicit values 0, 1 and 2 in declaration order, so reordering them changes
''' what existing values mean.
''' </summary>
Public Enum SynchronizationRange
    synch15Days
    synch3Months
    synchAll
End Enum

''' <summary>
''' Each member is a distinct power of two, so members can be combined with Or and tested with And
''' or HasFlag.
''' </summary>
<Flags> Public Enum SettingsFlags
    CRM = 1
    PlanningInterne = 2
    ActionsCommerciales = 4
End Enum
