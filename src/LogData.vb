Imports System.Runtime.Serialization

<DataContract(Namespace:="")> Public Class LogData
    ''' <summary>
    ''' Stored under the key synchronization. LogManager keeps this array non-null and trims it to
    ''' 100 entries.
    ''' </summary>
    <DataMember(Name:="synchronization")> Public Property Details As LogDataDetail()
    <DataMember(Name:="lastsynchronizationdate")> Public Property LastSynchronizationDate As String
End Class
<DataContract(Namespace:="")> Public Class LogDataDetail
    <DataMember(Name:="type")> Public Property Type As LogDataType
    <DataMember(Name:="message")> Public Property Message As String
    <DataMember(Name:="stacktrace")> Public Property StackTrace As String
    ''' <summary>
    ''' Held as text. LogManager fills it from DateTime values and parses it back with Date.Parse
    ''' when trimming.
    ''' </summary>
    <DataMember(Name:="date")> Public Property [Date] As String
    <DataMember(Name:="success")> Public Property Success As Boolean
End Class

Public Enum LogDataType
    Synch
    Login
    [Error]
End Enum
