' Wraps a JSON REST server behind shared functions. Login posts the credentials and keeps the
' returned session token, representative code and user settings in shared fields. Every later call
' appends a path to the server name, serializes a request object, and sends it through
' RestWebService.Request with that token. It then deserializes the reply into a typed response.
' Login must therefore succeed first, or the other calls send an empty token. Network errors are
' logged and usually turned into Nothing, and actions missing required fields are logged through
' LogItemsManager rather than sent.
Imports System.Net
Imports System.Security.Cryptography.X509Certificates

Public Class WebServicesErp

    ''' <summary>
    ''' Paths are appended directly to the server name. POST and PUT for the same resource share one
    ''' path and differ only by HTTP verb. UpdateAction and the two batch action methods use literal
    ''' paths instead of these constants.
    ''' </summary>
    Private Const _LoginUrl As String = "/login"
    Private Const _GetDateTime As String = "/datetime/"
    Private Const _GetClientsUrl As String = "/clients/"
    Private Const _GetActionCodesUrl As String = "/actioncodes/"
    Private Const _GetActionsUrl As String = "/actions/"
    Private Const _GetTextesUrl As String = "/textes/"
    Private Const _GetFichiersUrl As String = "/fichiers/"
    Private Const _GetEmailsUrl As String = "/emails/"
    Private Const _GetCalendrierUrl As String = "/calendrier"
    Private Const _PostClientUrl As String = "/client"
    Private Const _PostActionUrl As String = "/action"
    Private Const _PostTexteUrl As String = "/texte"
    Private Const _PutClientUrl As String = "/client"
    Private Const _PutActionUrl As String = "/action"
    Private Const _PutTexteUrl As String = "/texte"
    Private Const _PostFichierUrl As String = "/fichier"
    Private Const _PostEmailUrl As String = "/email"

    ''' <summary>
    ''' Session state is shared by the whole process. Being private, it is written only by Login.
    ''' _UUID travels as the token on each later request, and _CREP is stamped onto every action and
    ''' client sent.
    ''' </summary>
    Private Shared _UUID As String = String.Empty
    Private Shared _CREP As String = String.Empty
    Private Shared _APPL As String = String.Empty
    Private Shared _NDOS As String = String.Empty
    Private Shared _ActionsCommercialesVisible As Boolean = False
    Private Shared _CRMVisible As Boolean = False
    Private Shared _PlanningInterneVisible As Boolean = False
    Private Shared _DossierCourriersEnregistres As String = String.Empty
    ''' <summary>
    ''' Turns True once Login has replaced the initial String.Empty with the server's UUID. IsNot
    ''' compares references, not text.
    ''' </summary>
    Public Shared Function IsLogged() As Boolean
        Return _UUID IsNot String.Empty
    End Function

    Public Shared Function GetAPPL() As String
        Return _APPL
    End Function

    Public Shared Function GetNDOS() As String
        Return _NDOS
    End Function

    Public Shared Function GetActionsCommercialesVisible() As Boolean
        Return _ActionsCommercialesVisible
    End Function

    Public Shared Function GetCRMVisible() As Boolean
        Return _CRMVisible
    End Function

    Public Shared Function GetPlanningInterneVisible() As Boolean
        Return _PlanningInterneVisible
    End Function

    Public Shared Function GetDossierCourriersEnregistres() As String
        Return _DossierCourriersEnregistres
    End Function


    Public Shared Function GetServerName(host As String, port As String) As String
        Return "https://" & host & ":" & port
    End Function

    ''' <summary>
    ''' Posts the serialized credentials with an empty token, since no session exists yet.
    ''' </summary>
    Public Shared Function Login(serverName As String, user As String, password As String) As Boolean
        Dim l As Login
        l = New Login
        l.User = user
        l.Password = password

        Dim dataStr As String = JSON.Serialize(Of Login)(l)

        Dim url As String = serverName & _LoginUrl

        Try
            Dim response As ResponseLogin

            response = JSON.Deserialize(Of ResponseLogin)(RestWebService.Request(url, "POST", "application/json", String.Empty, dataStr))

            ' Session fields are stored only when the reply, its Login part and its UUID are all
            ' present. Otherwise this returns False and the previous state is left untouched.
            If Not response Is Nothing Then
                If Not response.Login Is Nothing Then
                    If Not response.Login.UUID Is Nothing Then
                        _UUID = response.Login.UUID
                        _CREP = response.Login.CREP
                        _APPL = response.Login.APPL
                        _NDOS = response.Login.NDOS
                        _CRMVisible = response.Login.CRMVisible
                        _ActionsCommercialesVisible = response.Login.ActionsCommercialesVisible
                        _PlanningInterneVisible = response.Login.PlanningInterneVisible
                        _DossierCourriersEnregistres = response.Login.DossierCourriersEnregistres

                        ' Success is compared with the text "true". The fields above are already
                        ' assigned at this point, so they stay set even when this returns False.
                        Dim res As Boolean = response.Success.Equals("true")

                        LogManager.GetInstance().Log(LogDataType.Login, res, Nothing, "", "")

                        Return res
                    End If
                End If
            End If

            Return False

        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' GET calls send an empty data string and rely on the stored token. They return Nothing when a
    ''' WebException is logged.
    ''' </summary>
    Public Shared Function GetDateTime(serverName As String) As ResponseGetDateTime
        Dim url As String = serverName & _GetDateTime
        Dim dataStr As String = String.Empty

        Try
            Return JSON.Deserialize(Of ResponseGetDateTime)(RestWebService.Request(url, "GET", "application/json", _UUID, dataStr))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function

    Public Shared Function GetClients(serverName As String) As ResponseGetClients
        Dim url As String = serverName & _GetClientsUrl
        Dim dataStr As String = String.Empty

        Try
            Return JSON.Deserialize(Of ResponseGetClients)(RestWebService.Request(url, "GET", "application/json", _UUID, dataStr))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function

    Public Shared Function GetActionCodes(serverName As String) As ResponseGetActionCodes
        Dim url As String = serverName & _GetActionCodesUrl
        Dim dataStr As String = String.Empty

        Try
            Return JSON.Deserialize(Of ResponseGetActionCodes)(RestWebService.Request(url, "GET", "application/json", _UUID, dataStr))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' The date range travels as a JSON body on the GET request. In Visual Basic, comparing a
    ''' DateTime with Nothing compares it with DateTime.MinValue. If either date is left at that
    ''' value, the body stays empty.
    ''' </summary>
    Public Shared Function GetActions(serverName As String, pDateDebut As DateTime, pDateFin As DateTime) As ResponseGetActions
        Dim url As String = serverName & _GetActionsUrl
        Dim dataStr As String = String.Empty
        Dim body As String = String.Empty


        If pDateDebut <> Nothing And pDateFin <> Nothing Then
            Dim actionData As ActionData
            actionData = New ActionData

            actionData.DateDebut = ConversionUtils.GetDateFromDateTime(pDateDebut)
            actionData.DateFin = ConversionUtils.GetDateFromDateTime(pDateFin)
            body = JSON.Serialize(Of ActionData)(actionData)

        End If


        Try
            Return JSON.Deserialize(Of ResponseGetActions)(RestWebService.Request(url, "GET", "application/json", _UUID, dataStr, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' The caller's filter object is serialized whole into the request body.
    ''' </summary>
    Public Shared Function GetTextes(serverName As String, texteData As TexteData) As ResponseGetTextes
        Dim url As String = serverName & _GetTextesUrl
        Dim dataStr As String = String.Empty
        Dim body As String = JSON.Serialize(Of TexteData)(texteData)

        Try
            Return JSON.Deserialize(Of ResponseGetTextes)(RestWebService.Request(url, "GET", "application/json", _UUID, dataStr, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' Visual Basic string "=" treats Nothing as equal to an empty string, so a missing field
    ''' counts as empty here. Such an action is logged with its start date and time and never sent,
    ''' and the caller gets Nothing.
    ''' </summary>
    Public Shared Function AddAction(serverName As String, action As Action) As ResponseAddAction
        If (action.CodeAction = String.Empty Or action.ObjetRelance = String.Empty Or action.NumClient = String.Empty) Then
            Dim dte As DateTime = ConversionUtils.ConvertDateTime(action.DateDebut, action.HeureDebut)
            LogItemsManager.GetInstance().Log(action.ObjetRelance, dte.ToString(), action.CodeAction, action.NumClient, String.Empty)
            Return Nothing
        End If

        Dim url As String = serverName & _PostActionUrl
        ' The caller's object is changed in place: its representative code is overwritten with the
        ' session's code before serialization.
        action.CodeRepresentant = _CREP
        Dim body As String = JSON.Serialize(Of Action)(action)

        Try
            Return JSON.Deserialize(Of ResponseAddAction)(RestWebService.Request(url, "POST", "application/json", _UUID, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Invalid actions are logged one by one and dropped. For example, three actions where one
    ''' lacks NumClient send two. The POST is still made when every action was dropped, and then it
    ''' carries an empty array.
    ''' </summary>
    Public Shared Function AddActions(serverName As String, actions() As Action) As ResponseAddActions
        Dim url As String = serverName & "/actions"
        Dim myActions As New List(Of Action)

        For Each action As Action In actions
            If (action.CodeAction = String.Empty Or action.ObjetRelance = String.Empty Or action.NumClient = String.Empty) Then
                Dim dte As DateTime = ConversionUtils.ConvertDateTime(action.DateDebut, action.HeureDebut)
                LogItemsManager.GetInstance().Log(action.ObjetRelance, dte.ToString(), action.CodeAction, action.NumClient, String.Empty)
            Else
                action.CodeRepresentant = _CREP
                myActions.Add(action)
            End If

        Next

        Dim actionsData As Actions
        actionsData = New Actions
        ' The valid actions are wrapped in one Actions object so the server receives a single
        ' batch.
        actionsData.Actions = myActions.ToArray

        Dim body As String = JSON.Serialize(Of Actions)(actionsData)

        Try
            Return JSON.Deserialize(Of ResponseAddActions)(RestWebService.Request(url, "POST", "application/json", _UUID, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Applies the same validation as AddAction, but sends a PUT to the same path, so the server
    ''' treats it as an update.
    ''' </summary>
    Public Shared Function UpdateAction(serverName As String, action As Action) As ResponseAddAction
        If (action.CodeAction = String.Empty Or action.ObjetRelance = String.Empty Or action.NumClient = String.Empty) Then
            Dim dte As DateTime = ConversionUtils.ConvertDateTime(action.DateDebut, action.HeureDebut)
            LogItemsManager.GetInstance().Log(action.ObjetRelance, dte.ToString(), action.CodeAction, action.NumClient, String.Empty)
            Return Nothing
        End If

        Dim url As String = serverName & "/action"
        action.CodeRepresentant = _CREP
        Dim body As String = JSON.Serialize(Of Action)(action)

        Try
            Return JSON.Deserialize(Of ResponseAddAction)(RestWebService.Request(url, "PUT", "application/json", _UUID, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' Behaves like AddActions, but also replaces apostrophes in ObjetRelance with spaces, so
    ''' "l'offre" becomes "l offre". Only this batch update does that, and it alters the caller's
    ''' objects.
    ''' </summary>
    Public Shared Function UpdateActions(serverName As String, actions() As Action) As ResponseAddActions
        Dim url As String = serverName & "/actions"
        Dim myActions As New List(Of Action)

        For Each action As Action In actions
            If (action.CodeAction = String.Empty Or action.ObjetRelance = String.Empty Or action.NumClient = String.Empty) Then
                Dim dte As DateTime = ConversionUtils.ConvertDateTime(action.DateDebut, action.HeureDebut)
                LogItemsManager.GetInstance().Log(action.ObjetRelance, dte.ToString(), action.CodeAction, action.NumClient, String.Empty)
            Else
                action.CodeRepresentant = _CREP
                If action.ObjetRelance.Contains("'") Then
                    action.ObjetRelance = action.ObjetRelance.Replace("'", " ")
                End If

                myActions.Add(action)
            End If
        Next

        Dim actionsData As Actions
        actionsData = New Actions
        actionsData.Actions = myActions.ToArray

        Dim body As String = JSON.Serialize(Of Actions)(actionsData)

        Try
            Return JSON.Deserialize(Of ResponseAddActions)(RestWebService.Request(url, "PUT", "application/json", _UUID, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' Clients get no field validation. Only the representative code is forced to the session's
    ''' value.
    ''' </summary>
    Public Shared Function AddClient(serverName As String, client As Client) As ResponseAddClient
        Dim url As String = serverName & _PostClientUrl
        client.CodeRepresentant = _CREP
        Dim body As String = JSON.Serialize(Of Client)(client)

        Try
            Return JSON.Deserialize(Of ResponseAddClient)(RestWebService.Request(url, "POST", "application/json", _UUID, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Sends a PUT to the same path as AddClient, after the same representative-code overwrite.
    ''' </summary>
    Public Shared Function UpdateClient(serverName As String, client As Client) As ResponseAddClient
        Dim url As String = serverName & _PutClientUrl
        client.CodeRepresentant = _CREP
        Dim body As String = JSON.Serialize(Of Client)(client)

        Try
            Return JSON.Deserialize(Of ResponseAddClient)(RestWebService.Request(url, "PUT", "application/json", _UUID, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' Report texts are sent as given, without a representative code. POST creates and
    ''' UpdateCompteRendu's PUT updates.
    ''' </summary>
    Public Shared Function AddCompteRendu(serverName As String, compteRendu As Texte) As ResponseAddTexte
        Dim url As String = serverName & _PostTexteUrl
        Dim body As String = JSON.Serialize(Of Texte)(compteRendu)

        Try
            Return JSON.Deserialize(Of ResponseAddTexte)(RestWebService.Request(url, "POST", "application/json", _UUID, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function

    Public Shared Function UpdateCompteRendu(serverName As String, compteRendu As Texte) As ResponseAddTexte
        Dim url As String = serverName & _PutTexteUrl
        Dim body As String = JSON.Serialize(Of Texte)(compteRendu)

        Try
            Return JSON.Deserialize(Of ResponseAddTexte)(RestWebService.Request(url, "PUT", "application/json", _UUID, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 20971520 is 20 × 1024 × 1024. A file whose Data length exceeds it is logged with its file
    ''' name and the action's details, and Nothing is returned without any request. A length equal
    ''' to the limit is sent. The action argument serves only that log entry.
    ''' </summary>
    Public Shared Function AddFichier(serverName As String, fichier As Fichier, action As Action) As ResponseAddFichier
        Dim maxAttachFileSize As Integer = 20971520

        If fichier.Data.Length > maxAttachFileSize Then
            Dim dte As DateTime = ConversionUtils.ConvertDateTime(action.DateDebut, action.HeureDebut)
            LogItemsManager.GetInstance().Log(action.ObjetRelance, dte.ToString(), action.CodeAction, action.NumClient, fichier.Filename)
            Return Nothing
        End If

        Dim url As String = serverName & _PostFichierUrl
        Dim body As String = JSON.Serialize(Of Fichier)(fichier)

        Try
            Return JSON.Deserialize(Of ResponseAddFichier)(RestWebService.Request(url, "POST", "application/json", _UUID, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' The filter is a Fichier with only NumAction set, serialized into the GET body.
    ''' </summary>
    Public Shared Function GetFichiers(serverName As String, nacc As String) As ResponseGetFichiers
        Dim url As String = serverName & _GetFichiersUrl
        Dim dataStr As String = String.Empty
        Dim body As String = JSON.Serialize(Of Fichier)(New Fichier With {.NumAction = nacc})

        Try
            Return JSON.Deserialize(Of ResponseGetFichiers)(RestWebService.Request(url, "GET", "application/json", _UUID, dataStr, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike the other calls, a WebException here yields a response with Success False and the
    ''' exception message. Network failures therefore reach the caller as data rather than Nothing.
    ''' </summary>
    Public Shared Function AddMail(serverName As String, email As Email) As ResponseAddEmail
        Dim url As String = serverName & _PostEmailUrl
        Dim body As String = JSON.Serialize(Of Email)(email)

        Try
            Return JSON.Deserialize(Of ResponseAddEmail)(RestWebService.Request(url, "POST", "application/json", _UUID, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
            Dim response As New ResponseAddEmail

            response.Success = False
            response.ResponseError = webEx.Message
            Return response
        End Try

    End Function

    ''' <summary>
    ''' Uses the same 20971520 limit as AddFichier, but oversize data returns Nothing without
    ''' logging. A caller must handle both Nothing and the failure object built below. The PUT goes
    ''' to the email path used by AddMail.
    ''' </summary>
    Public Shared Function UpdateMailData(serverName As String, UpdateEmail As UpdateMailData) As ResponseAddEmail
        Dim maxAttachFileSize As Integer = 20971520

        If UpdateEmail.Data.Length > maxAttachFileSize Then
            Return Nothing
        End If
        Dim url As String = serverName & _PostEmailUrl
        Dim body As String = JSON.Serialize(Of UpdateMailData)(UpdateEmail)

        Try
            Return JSON.Deserialize(Of ResponseAddEmail)(RestWebService.Request(url, "PUT", "application/json", _UUID, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
            Dim response As New ResponseAddEmail

            response.Success = False
            response.ResponseError = webEx.Message
            Return response
        End Try

    End Function

    ''' <summary>
    ''' The filter is an Email carrying only MailId, sent in the GET body.
    ''' </summary>
    Public Shared Function GetMail(serverName As String, mailid As String) As ResponseGetEmails
        Dim url As String = serverName & _GetEmailsUrl
        Dim dataStr As String = String.Empty
        Dim body As String = JSON.Serialize(Of Email)(New Email With {.MailId = mailid})

        Try
            Return JSON.Deserialize(Of ResponseGetEmails)(RestWebService.Request(url, "GET", "application/json", _UUID, dataStr, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' The caller's calendar request is serialized whole as the GET body. A WebException is logged
    ''' and Nothing returned.
    ''' </summary>
    Public Shared Function GetCalendrier(serverName As String, Calendrier As GetCalendrier) As ResponseGetCalendrier
        Dim url As String = serverName & _GetCalendrierUrl
        Dim dataStr As String = String.Empty
        Dim body As String = JSON.Serialize(Of GetCalendrier)(Calendrier)

        Try
            Return JSON.Deserialize(Of ResponseGetCalendrier)(RestWebService.Request(url, "GET", "application/json", _UUID, dataStr, body))
        Catch webEx As WebException
            RestWebService.LogWebException(webEx)
        End Try

        Return Nothing
    End Function

End Class
