''' <summary>
''' Keeps a capped, persisted history of synchronization, login and error events in log.json, plus
''' the server date of the last successful synchronization. The first GetInstance call creates the
''' single instance and loads the file. Load makes sure Details is non-null so Log can append
''' directly. Every Log or ResetLog call rewrites the whole file.
''' </summary>
Public Class LogManager
    Private Const _LogFilename As String = "log.json"
    Private Const _MaxLogEntries As Integer = 100
    Private _Data As LogData
    ''' <summary>
    ''' Kept only in memory, so it is Nothing after a restart until an Error entry is logged.
    ''' </summary>
    Private _LastErrorMessage As String = Nothing
    Private Shared _Instance As LogManager = Nothing

    Public Structure LogType
        Public Const Synch As String = "Synchronization"
        Public Const Login As String = "Login"
        Public Const [Error] As String = "Error"
    End Structure

#Region "Properties"

    Public ReadOnly Property Logs As LogDataDetail()
        Get
            Return _Data.Details
        End Get
    End Property

#End Region

#Region "Constructors"

    Private Sub New()

    End Sub

#End Region

#Region "Interface"

    Public Sub Log(type As LogDataType, success As Boolean, Optional serverDate As Date = Nothing, Optional message As String = "", Optional stacktace As String = "")
        ' Assigning DateTime.Now to the string Date property converts it using the current
        ' culture, and Date.Parse in Save must be able to read that text back.
        Dim logData As New LogDataDetail With {.Type = type, .Message = message, .StackTrace = stacktace, .Date = DateTime.Now, .Success = success}
        ' For Login and Synch entries, the caller's message is replaced with fixed text chosen by
        ' success; only Error entries keep it.
        If type = LogDataType.Login Then
            logData.Message = Messages.txtMsgConnectionFailed
            If logData.Success Then
                logData.Message = Messages.txtMsgConnectionSucceded
            End If
        End If
        If type = LogDataType.Synch Then
            logData.Message = Messages.txtMsgSynchFailed
            If logData.Success Then
                ' If serverDate is omitted, this stores Date's default value, midnight on 1
                ' January of year 1.
                _Data.LastSynchronizationDate = serverDate
                logData.Message = Messages.txtMsgSynchSucceded
            End If
        End If
        If type = LogDataType.[Error] Then
            _LastErrorMessage = message
        End If
        Array.Resize(_Data.Details, _Data.Details.Length + 1)
        _Data.Details(_Data.Details.Length - 1) = logData

        Save()

    End Sub

    Public Function GetLastLogMessage() As LogDataDetail
        If _Data.Details IsNot Nothing AndAlso _Data.Details.Length > 0 Then
            ' After a trim the array is in date order, so the last element is the newest by date;
            ' otherwise it is the last entry appended.
            Return _Data.Details(_Data.Details.Length - 1)
        End If
        Return Nothing
    End Function

    Public Function GetLastErrorMessage() As String
        Return _LastErrorMessage
    End Function


    Public Sub ResetLog()
        _Data.Details = New LogDataDetail() {}
        Save()
    End Sub

    Public Function GetLastSynchronization() As String
        Return _Data.LastSynchronizationDate
    End Function

    ''' <summary>
    ''' Get singleton instance
    ''' </summary>
    Public Shared Function GetInstance() As LogManager

        If _Instance Is Nothing Then
            _Instance = New LogManager
            _Instance.Load()
        End If
        Return _Instance

    End Function

#End Region

#Region "Private methods"

    Private Sub Save()
        If _Data IsNot Nothing AndAlso _Data.Details IsNot Nothing AndAlso _Data.Details.Length > _MaxLogEntries Then
            ' Example: with 101 entries, sorting oldest first and skipping 101 - 100 = 1 drops the
            ' single oldest entry. An unparseable date makes Date.Parse throw.
            _Data.Details = _Data.Details.OrderBy(Function(b) Date.Parse(b.Date).Ticks).Skip(_Data.Details.Length - _MaxLogEntries).ToArray
        End If
        FileTools.Save(Of LogData)(_LogFilename, _Data)
    End Sub

    Private Sub Load()
        _Data = FileTools.Load(Of LogData)(_LogFilename)
        If _Data Is Nothing Then
            _Data = New LogData
            Save()
        End If
        If _Data.Details Is Nothing Then
            _Data.Details = New LogDataDetail() {}
            Save()
        End If
    End Sub

#End Region

End Class
