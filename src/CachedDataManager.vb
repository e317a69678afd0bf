''' <summary>
''' Holds one shared, lazily loaded copy of data.json: the first GetInstance call creates the
''' instance and loads the file, and later calls return that same instance. Reads come from memory,
''' while the ActionsCodes setter replaces the array and rewrites the whole file.
''' </summary>
Public Class CachedDataManager
    Private Const _DataFilename As String = "data.json"
    Private _Data As CachedData
    Private Shared _Instance As CachedDataManager = Nothing


#Region "Properties"

    Public Property ActionsCodes As ActionCode()
        Get
            Return _Data.ActionCodes
        End Get
        Set(value As ActionCode())
            _Data.ActionCodes = value
            Save()
        End Set
    End Property

#End Region

#Region "Constructors"

    Private Sub New()

    End Sub

#End Region

#Region "Interface"

    Public Shared Function GetInstance() As CachedDataManager

        If _Instance Is Nothing Then
            _Instance = New CachedDataManager
            _Instance.Load()
        End If
        Return _Instance

    End Function

#End Region

#Region "Private methods"

    Private Sub Save()
        FileTools.Save(Of CachedData)(_DataFilename, _Data)
    End Sub

    Private Sub Load()
        _Data = FileTools.Load(Of CachedData)(_DataFilename)
        ' A missing or unreadable file yields Nothing, so an empty CachedData is written out.
        If _Data Is Nothing Then
            _Data = New CachedData
            Save()
        End If
    End Sub

#End Region
End Class
