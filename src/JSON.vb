' Converts between JSON text and objects with DataContractJsonSerializer, reading from UTF-8 bytes
' in a memory stream and writing into one that is then read back as text.
Imports System.IO
Imports System.Runtime.Serialization.Json
Imports System.Text

Public Class JSON

    Public Shared Function Deserialize(Of T As New)(ByVal data As String) As T

        Dim ms As New MemoryStream(Encoding.UTF8.GetBytes(data))

        Dim serializer As New DataContractJsonSerializer(GetType(T))

        Dim instance As T = CType(serializer.ReadObject(ms), T)

        ms.Close()
        ms.Dispose()

        Return instance

    End Function


    Public Shared Function Serialize(Of T As New)(ByVal data As T) As String

        Dim result As String

        Dim ms As New MemoryStream()

        ' Uses the runtime type of data rather than T, so a subclass writes its own contract;
        ' Nothing fails here.
        Dim serializer As New DataContractJsonSerializer(data.GetType())
        serializer.WriteObject(ms, data)

        ' Rewinds after writing, or ReadToEnd would return nothing.
        ms.Position = 0

        Dim sr As New StreamReader(ms)
        result = sr.ReadToEnd

        sr.Close()
        sr.Dispose()
        ms.Close()
        ms.Dispose()

        Return " " & result

    End Function

End Class
