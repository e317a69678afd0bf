''' <summary>
''' Describes the login reply: ResponseLogin carries error text, a success string and, under result,
''' a Login object whose properties map to lower-case JSON keys such as uuid, user, crep, ndos and
''' crm_visible, including three Boolean visibility flags and a folder string. The initializers set
''' UUID and Success to empty strings only for objects built with New; DataContractJsonSerializer
''' skips constructors, so a key absent from the reply leaves them Nothing.
''' </summary>
<Runtime.Serialization.DataContractAttribute(Namespace:="")> _
Public Class Login

    <Runtime.Serialization.DataMember(Name:="uuid")> _
    Public Property UUID() As String = String.Empty

    <Runtime.Serialization.DataMember(Name:="user")> _
    Public Property User As String

    <Runtime.Serialization.DataMember(Name:="password")> _
    Public Property Password As String

    <Runtime.Serialization.DataMember(Name:="crep")> _
    Public Property CREP As String

    <Runtime.Serialization.DataMember(Name:="appl")> _
    Public Property APPL As String

    <Runtime.Serialization.DataMember(Name:="ndos")> _
    Public Property NDOS As String

    <Runtime.Serialization.DataMember(Name:="crm_visible")> _
    Public Property CRMVisible As Boolean

    <Runtime.Serialization.DataMember(Name:="actions_commerciales_visible")> _
    Public Property ActionsCommercialesVisible As Boolean

    <Runtime.Serialization.DataMember(Name:="planning_interne_visible")> _
    Public Property PlanningInterneVisible As Boolean

    <Runtime.Serialization.DataMember(Name:="dossier_courriers_enregistres")> _
    Public Property DossierCourriersEnregistres As String

End Class

<Runtime.Serialization.DataContractAttribute(Namespace:="")> _
Public Class ResponseLogin

    <Runtime.Serialization.DataMember(Name:="error")> _
    Public Property ResponseError() As String

    <Runtime.Serialization.DataMember(Name:="success")> _
    Public Property Success() As String = String.Empty

    <Runtime.Serialization.DataMember(Name:="result")> _
    Public Property Login() As Login

End Class
