Imports System.IO

Public Class FileTools
    Private Shared ReadOnly _StrEurekaSolutionFolderName As String = "PriraVo"
    Private Shared ReadOnly _StrApplicationName As String = "AddInOutlook"

#Region "Properties"

    ''' <summary>
    ''' Get Windows data directory for current user
    ''' </summary>
    Private Shared ReadOnly Property UserDirectory As String
        Get
            ' For example, this gives the current user's roaming AppData folder followed by
            ' PriraVo\AddInOutlook.
            Dim appDataDir As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            Return System.IO.Path.Combine(appDataDir, _StrEurekaSolutionFolderName, _StrApplicationName)
        End Get
    End Property

#End Region

#Region "Shared Interface"

    Public Shared ReadOnly Property UserDirectoryExists As Boolean
        Get
            Return Directory.Exists(UserDirectory)
        End Get
    End Property

    Public Shared Sub CreateApplicationDataFolder()
        Try
            ' Also creates missing parent folders and does nothing if the folder already exists.
            ' Any failure is swallowed, so check UserDirectoryExists afterwards.
            Directory.CreateDirectory(UserDirectory)
        Catch
        End Try
    End Sub

    Public Shared Sub Append(Of T As New)(filename As String, data As T)
        Dim fn As String = System.IO.Path.Combine(UserDirectory, filename)
        ' Serialization runs outside the Try, so its exceptions reach the caller, while file write
        ' errors are silently ignored.
        Dim datastr As String = JSON.Serialize(Of T)(data)
        Try
            ' Adds the new text directly after the existing content with no separator, so several
            ' calls leave back-to-back documents that Load would read as one text.
            My.Computer.FileSystem.WriteAllText(fn, datastr, True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Save data in file in user storage (filename), overwrite if file already exists
    ''' </summary>
    Public Shared Sub Save(Of T As New)(filename As String, data As T)
        Dim fn As String = System.IO.Path.Combine(UserDirectory, filename)
        Dim datastr As String = JSON.Serialize(Of T)(data)
        Try
            ' Append, Save and Load do not create the folder, and writes into a missing folder
            ' fail silently, so CreateApplicationDataFolder must run first.
            My.Computer.FileSystem.WriteAllText(fn, datastr, False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Load data from file in user storage (filename)
    ''' </summary>
    Public Shared Function Load(Of T As New)(filename As String) As T
        Dim fn As String = System.IO.Path.Combine(UserDirectory, filename)
        Dim fileexists As Boolean = My.Computer.FileSystem.FileExists(fn)
        Dim data As T = Nothing
        If fileexists Then
            Try
                ' read from file
                data = JSON.Deserialize(Of T)(My.Computer.FileSystem.ReadAllText(fn))
            Catch ex As Exception

            End Try
        End If
        ' Returns Nothing when the file is missing or cannot be read or deserialized; the managers
        ' rely on this to recreate default data.
        Return data
    End Function

#End Region

End Class
