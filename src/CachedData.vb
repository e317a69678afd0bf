Imports System.Runtime.Serialization

<DataContract(Namespace:="")> Public Class CachedData
    ''' <summary>
    ''' Array of ActionCode, persisted under the key actioncodes in data.json.
    ''' </summary>
    <DataMember(Name:="actioncodes")> Public Property ActionCodes As ActionCode()
End Class
