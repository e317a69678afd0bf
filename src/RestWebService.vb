Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Text

''' <summary>
''' Sends one HTTP request per call and returns the whole response body as a string. The public
''' Request overloads hand off to CreateRequest, which sets the TLS protocols, timeout, method,
''' content type, the UUID and data headers and the certificate callback, and writes any UTF-8 body.
''' GetResponse then reads the reply to the end. Each call blocks until it is done, and a failing
''' request surfaces as an exception from the .NET web classes, which LogWebException can write to
''' the shared log.
''' </summary>
Public Class RestWebService
    Public Structure Method
        Public Const POST As String = "POST"
        Public Const [Get] As String = "GET"
        Public Const [PUT] As String = "PUT"
    End Structure

    Public Structure ContentType
        Public Const JSON As String = "application/json"
    End Structure

    ''' <summary>
    ''' Certificate validation callback that returns True for every sender, certificate, chain and
    ''' policy-error combination, so the TLS handshake goes ahead whatever the server presents.
    ''' </summary>
    Public Shared Function AcceptAllCertifications(ByVal sender As Object, ByVal certification As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean

        Return True
    End Function

    ''' <summary>
    ''' Returns a request whose body, if any, has already been written, so the caller only still
    ''' needs GetResponse.
    ''' </summary>
    Private Shared Function CreateRequest(ByVal url As String, ByVal method As String, ByVal contentType As String,
                                          ByVal uuid As String, ByVal headerData As String, ByVal data As String) _
        As HttpWebRequest

        'Set security protocol if necessary
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

        ' Encodes once so the same bytes give both ContentLength and the stream write; for example
        ' "é" is one character but two bytes, so ContentLength is 2. A Nothing data throws here,
        ' before any request exists.
        Dim postDataInBytes() As Byte = New UTF8Encoding(True).GetBytes(data)
        Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
        ' Timeout is in milliseconds: 300000 ms is five minutes for GetRequestStream and
        ' GetResponse.
        request.Timeout = 300000
        request.Method = method
        request.ContentType = contentType
        request.ContentLength = postDataInBytes.Length
        ' Both headers are added on every request, and the five-argument overload sends the data
        ' header with an empty value.
        request.Headers.Add("UUID", uuid)
        request.Headers.Add("data", headerData)

        'Allow self certified SLL
        request.ServerCertificateValidationCallback = AddressOf AcceptAllCertifications

        ' Writes the body only when data is not the String.Empty instance; opening the request
        ' stream here starts sending before the response is asked for.
        If Not data Is String.Empty Then
            Dim requestStream As Stream = request.GetRequestStream()
            requestStream.Write(postDataInBytes, 0, postDataInBytes.Length)
            requestStream.Close()
            requestStream.Dispose()
        End If

        Return request
    End Function

    ''' <summary>
    ''' Blocks until the server answers, then reads the whole body as one string with the
    ''' StreamReader default UTF-8 decoding.
    ''' </summary>
    Private Shared Function GetResponse(ByVal request As HttpWebRequest) As String
        Dim response As WebResponse = request.GetResponse()
        Dim responseStream As Stream = response.GetResponseStream()

        Dim reader As StreamReader = New StreamReader(responseStream)
        Dim json As String = reader.ReadToEnd()

        responseStream.Close()
        responseStream.Dispose()
        reader.Close()
        reader.Dispose()

        Return json
    End Function

    ''' <summary>
    ''' Logs only the message and stack trace, as an Error stamped with the current local time.
    ''' </summary>
    Public Shared Sub LogWebException(ByVal exception As WebException)
        LogManager.GetInstance().Log(LogDataType.Error, False, Date.Now, exception.Message, exception.StackTrace)
    End Sub

    ''' <summary>
    ''' Same as the six-argument overload, with an empty data header.
    ''' </summary>
    Public Shared Function Request(ByVal url As String, ByVal method As String, ByVal contentType As String,
                                   ByVal uuid As String, ByVal data As String) As String

        Return Request(url, method, contentType, uuid, data, String.Empty)
    End Function

    Public Shared Function Request(ByVal url As String, ByVal method As String, ByVal contentType As String,
                                   ByVal uuid As String, ByVal data As String, ByVal headerData As String) As String

        Return GetResponse(CreateRequest(url, method, contentType, uuid, headerData, data))
    End Function
End Class
