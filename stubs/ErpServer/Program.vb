' Small working replacement for the ERP's REST web service that the add-in calls (see README). It
' listens on 127.0.0.1 over HTTPS with a self-signed certificate made at start, keeps its data in
' memory, reads it from the JSON file given and writes it back after each change.
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Authentication
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Text.Json.Nodes

Module Program

    Private _DataPath As String
    Private _Data As JsonObject
    Private ReadOnly _Sessions As New Dictionary(Of String, JsonObject)
    Private ReadOnly _Lock As New Object

    Sub Main(args As String())
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: dotnet ErpServer.dll <data.json> [port]")
            Environment.Exit(2)
        End If
        _DataPath = args(0)
        _Data = JsonNode.Parse(File.ReadAllText(_DataPath)).AsObject()
        Dim port As Integer = If(args.Length > 1, Integer.Parse(args(1)), 48363)

        Dim certificate As X509Certificate2 = CreateCertificate()
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("ERP stand-in listening on https://127.0.0.1:" & port)
        While True
            Dim client As TcpClient = listener.AcceptTcpClient()
            Threading.Tasks.Task.Run(Sub() Serve(client, certificate))
        End While
    End Sub

    Private Function CreateCertificate() As X509Certificate2
        Using key As RSA = RSA.Create(2048)
            Dim request As New CertificateRequest("CN=localhost", key, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
            Using certificate As X509Certificate2 = request.CreateSelfSigned(DateTimeOffset.Now.AddDays(-1), DateTimeOffset.Now.AddYears(1))
                Return X509CertificateLoader.LoadPkcs12(certificate.Export(X509ContentType.Pfx), Nothing)
            End Using
        End Using
    End Function

    ''' <summary>One request a connection: read it, answer it, close.</summary>
    Private Sub Serve(client As TcpClient, certificate As X509Certificate2)
        Try
            Using client
                Using ssl As New SslStream(client.GetStream(), False)
                    ssl.AuthenticateAsServer(certificate, False, SslProtocols.Tls12 Or SslProtocols.Tls13, False)
                    Dim head As String = ReadHead(ssl)
                    Dim lines As String() = head.Split(New String() {vbCrLf}, StringSplitOptions.None)
                    Dim requestLine As String() = lines(0).Split(" "c)
                    Dim headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    For Each line In lines.Skip(1)
                        Dim colon As Integer = line.IndexOf(":"c)
                        If colon > 0 Then headers(line.Substring(0, colon).Trim()) = line.Substring(colon + 1).Trim()
                    Next
                    If headers.ContainsKey("Expect") Then
                        Dim continueBytes As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
                        ssl.Write(continueBytes, 0, continueBytes.Length)
                    End If
                    Dim length As Integer = If(headers.ContainsKey("Content-Length"), Integer.Parse(headers("Content-Length")), 0)
                    Dim body(length - 1) As Byte
                    Dim read As Integer = 0
                    While read < length
                        Dim n As Integer = ssl.Read(body, read, length - read)
                        If n = 0 Then Exit While
                        read += n
                    End While

                    Dim status As Integer = 200
                    Dim answer As JsonObject
                    Try
                        answer = Handle(requestLine(0), requestLine(1), headers, Encoding.UTF8.GetString(body, 0, read), status)
                    Catch ex As Exception When TypeOf ex Is System.Text.Json.JsonException OrElse TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is FormatException
                        status = 400
                        answer = New JsonObject From {{"error", "Requête invalide : " & ex.Message}, {"result", Nothing}}
                    End Try
                    Dim payload As Byte() = Encoding.UTF8.GetBytes(answer.ToJsonString())
                    Dim reason As String = If(status = 200, "OK", If(status = 401, "Unauthorized", If(status = 404, "Not Found", "Bad Request")))
                    Dim responseHead As String = "HTTP/1.1 " & status & " " & reason & vbCrLf &
                        "Content-Type: application/json; charset=utf-8" & vbCrLf &
                        "Content-Length: " & payload.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf
                    Dim headBytes As Byte() = Encoding.ASCII.GetBytes(responseHead)
                    ssl.Write(headBytes, 0, headBytes.Length)
                    ssl.Write(payload, 0, payload.Length)
                    ssl.Flush()
                End Using
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("connection failed: " & ex.Message)
        End Try
    End Sub

    Private Function ReadHead(stream As Stream) As String
        Dim bytes As New List(Of Byte)
        While bytes.Count < 4 OrElse Not (bytes(bytes.Count - 4) = 13 AndAlso bytes(bytes.Count - 3) = 10 AndAlso bytes(bytes.Count - 2) = 13 AndAlso bytes(bytes.Count - 1) = 10)
            Dim b As Integer = stream.ReadByte()
            If b < 0 Then Exit While
            bytes.Add(CByte(b))
        End While
        Return Encoding.ASCII.GetString(bytes.ToArray()).TrimEnd()
    End Function

    Private Function Answer(result As JsonNode, Optional [error] As String = Nothing) As JsonObject
        Return New JsonObject From {{"error", [error]}, {"result", result}}
    End Function

    Private Function Text(node As JsonNode, key As String) As String
        Dim value As JsonNode = If(node Is Nothing, Nothing, node(key))
        Return If(value Is Nothing, String.Empty, value.ToString())
    End Function

    Private Function List(name As String) As JsonArray
        If _Data(name) Is Nothing Then _Data(name) = New JsonArray()
        Return _Data(name).AsArray()
    End Function

    ''' <summary>Copies of the records of a list that match.</summary>
    Private Function Matching(name As String, matches As Func(Of JsonNode, Boolean)) As JsonArray
        Return New JsonArray(List(name).Where(matches).Select(Function(n) n.DeepClone()).ToArray())
    End Function

    ''' <summary>The next number of a key: one more than the largest number already used.</summary>
    Private Function NextNumber(name As String, key As String) As String
        Dim numbers = List(name).Select(Function(n) Text(n, key)).Where(Function(s) s.All(AddressOf Char.IsDigit) AndAlso s <> "").Select(Function(s) Long.Parse(s))
        Return (If(numbers.Any(), numbers.Max(), 0) + 1).ToString()
    End Function

    Private Sub Replace(name As String, item As JsonObject, matches As Func(Of JsonNode, Boolean))
        Dim items As JsonArray = List(name)
        Dim found As JsonNode = items.FirstOrDefault(matches)
        If found Is Nothing Then
            items.Add(item)
        Else
            items(items.IndexOf(found)) = item
        End If
    End Sub

    ''' <summary>The ERP keeps a record's modification date and time itself, at each write.</summary>
    Private Sub Stamp(record As JsonObject)
        Dim now As DateTime = DateTime.Now
        record("dma8") = now.ToString("yyyyMMdd")
        record("hhm6") = now.ToString("HHmmss")
    End Sub

    Private Sub Save()
        File.WriteAllText(_DataPath, _Data.ToJsonString(New System.Text.Json.JsonSerializerOptions With {.WriteIndented = True, .Encoder = System.Text.Encodings.Web.JavaScriptEncoder.UnsafeRelaxedJsonEscaping}))
    End Sub

    Private Function InRange(value As String, criteria As JsonNode, fromKey As String, toKey As String) As Boolean
        Dim low As String = Text(criteria, fromKey)
        Dim high As String = Text(criteria, toKey)
        Return (low = "" OrElse String.CompareOrdinal(value, low) >= 0) AndAlso (high = "" OrElse String.CompareOrdinal(value, high) <= 0)
    End Function

    Private Function Parse(json As String) As JsonObject
        If String.IsNullOrWhiteSpace(json) Then Return New JsonObject()
        Return JsonNode.Parse(json).AsObject()
    End Function

    Private Function Handle(method As String, path As String, headers As Dictionary(Of String, String), body As String, ByRef status As Integer) As JsonObject
        SyncLock _Lock
            Dim request As JsonObject = Parse(body)
            Dim criteria As JsonObject = Parse(If(headers.ContainsKey("data"), headers("data"), ""))
            Dim route As String = method.ToUpperInvariant() & " " & path.TrimEnd("/"c).ToLowerInvariant()

            If route = "POST /login" Then
                Dim user As JsonNode = List("users").FirstOrDefault(Function(u) Text(u, "user") = Text(request, "user") AndAlso Text(u, "password") = Text(request, "password"))
                If user Is Nothing Then
                    Return New JsonObject From {{"success", "false"}, {"error", "Utilisateur ou mot de passe incorrect."}}
                End If
                Dim uuid As String = Guid.NewGuid().ToString()
                _Sessions(uuid) = user.AsObject()
                Dim result As New JsonObject From {{"uuid", uuid}, {"user", Text(user, "user")}, {"crep", Text(user, "crep")}, {"appl", Text(user, "appl")}, {"ndos", Text(user, "ndos")},
                    {"crm_visible", user("crm_visible")?.DeepClone()}, {"actions_commerciales_visible", user("actions_commerciales_visible")?.DeepClone()},
                    {"planning_interne_visible", user("planning_interne_visible")?.DeepClone()}, {"dossier_courriers_enregistres", Text(user, "dossier_courriers_enregistres")}}
                Return New JsonObject From {{"success", "true"}, {"error", Nothing}, {"result", result}}
            End If

            Dim session As JsonObject = Nothing
            If Not headers.ContainsKey("UUID") OrElse Not _Sessions.TryGetValue(headers("UUID"), session) Then
                status = 401
                Return Answer(Nothing, "Session inconnue.")
            End If
            Dim crep As String = Text(session, "crep")

            Select Case route
                Case "GET /datetime"
                    Return Answer(New JsonObject From {{"date", DateTime.Now.ToString("yyyyMMdd")}, {"time", DateTime.Now.ToString("HHmmss")}})
                Case "GET /clients"
                    Return Answer(Matching("clients", Function(c) Text(c, "crep") = crep))
                Case "POST /client", "PUT /client"
                    If Text(request, "ncli") = "" Then request("ncli") = NextNumber("clients", "ncli")
                    ' A client the ERP creates owes nothing yet.
                    If method = "POST" AndAlso Text(request, "mten") = "" Then request("mten") = "0.00"
                    Stamp(request)
                    Dim ncli As String = Text(request, "ncli")
                    Replace("clients", request, Function(c) Text(c, "ncli") = ncli)
                    Save()
                    Return Answer(Nothing)
                Case "GET /actioncodes"
                    Return Answer(List("actioncodes").DeepClone())
                Case "GET /actions"
                    Return Answer(Matching("actions", Function(a) Text(a, "crep") = crep AndAlso InRange(Text(a, "dacd"), criteria, "datedebut", "datefin")))
                Case "POST /action", "PUT /action"
                    Dim saved As JsonObject = StoreAction(request, method)
                    Save()
                    Return Answer(saved.DeepClone())
                Case "POST /actions", "PUT /actions"
                    Dim saved As New JsonArray()
                    For Each action In request("actions").AsArray().ToList()
                        saved.Add(StoreAction(action.DeepClone().AsObject(), method).DeepClone())
                    Next
                    Save()
                    Return Answer(saved)
                Case "GET /textes"
                    Dim naccs As New HashSet(Of String)(If(criteria("nacc") Is Nothing, New String() {}, criteria("nacc").AsArray().Select(Function(n) n.ToString())))
                    Dim type As String = Text(criteria, "type")
                    Return Answer(Matching("textes", Function(t) naccs.Contains(Text(t, "nacc")) AndAlso Text(t, "type") = type))
                Case "POST /texte", "PUT /texte"
                    Stamp(request)
                    Dim nacc As String = Text(request, "nacc")
                    Dim type As String = Text(request, "type")
                    Replace("textes", request, Function(t) Text(t, "nacc") = nacc AndAlso Text(t, "type") = type)
                    Save()
                    Return Answer(Nothing)
                Case "GET /fichiers"
                    Dim nacc As String = Text(criteria, "nacc")
                    Return Answer(Matching("fichiers", Function(f) Text(f, "nacc") = nacc))
                Case "POST /fichier"
                    Convert.FromBase64String(Text(request, "data"))
                    request("chem") = "fichiers\" & Text(request, "nacc") & "\" & Text(request, "filename")
                    List("fichiers").Add(request)
                    Save()
                    Return Answer(Nothing)
                Case "POST /email"
                    request("incd") = NextNumber("emails", "incd")
                    request("files") = New JsonArray()
                    List("emails").Add(request)
                    Save()
                    Return New JsonObject From {{"success", "true"}, {"error", Nothing}, {"result", New JsonObject From {{"incd", Text(request, "incd")}}}}
                Case "PUT /email"
                    Dim incd As String = Text(request, "incd")
                    Dim email As JsonNode = List("emails").FirstOrDefault(Function(m) Text(m, "incd") = incd)
                    If email Is Nothing Then
                        Return New JsonObject From {{"success", "false"}, {"error", "Courriel inconnu : " & incd}}
                    End If
                    Convert.FromBase64String(Text(request, "data"))
                    email("files").AsArray().Add(New JsonObject From {{"filename", Text(request, "filename")}, {"type", Text(request, "type")}, {"data", Text(request, "data")}})
                    Save()
                    Return New JsonObject From {{"success", "true"}, {"error", Nothing}, {"result", New JsonObject From {{"incd", incd}}}}
                Case "GET /emails"
                    Dim mailid As String = Text(criteria, "mailid")
                    Return Answer(Matching("emails", Function(m) Text(m, "mailid") = mailid))
                Case "GET /calendrier"
                    Return Answer(Matching("taches", Function(t) Text(t, "appl") = Text(criteria, "appl") AndAlso Text(t, "ndos") = Text(criteria, "ndos") AndAlso
                        Text(t, "matricule") = Text(criteria, "user") AndAlso InRange(Text(t, "date_debut8"), criteria, "datedebut", "datefin")))
            End Select

            status = 404
            Return Answer(Nothing, "Chemin inconnu : " & method & " " & path)
        End SyncLock
    End Function

    ''' <summary>Adds the action under a new number, or replaces the one with its number.</summary>
    Private Function StoreAction(action As JsonObject, method As String) As JsonObject
        If method = "POST" OrElse Text(action, "nacc") = "" Then action("nacc") = NextNumber("actions", "nacc")
        Stamp(action)
        Dim nacc As String = Text(action, "nacc")
        Replace("actions", action, Function(a) Text(a, "nacc") = nacc)
        Return action
    End Function

End Module
