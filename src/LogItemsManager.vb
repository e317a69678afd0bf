''' <summary>
''' Keeps a persisted list of action synchronization error entries in logitems.json, loaded once by
''' the first GetInstance call. Load makes sure that _Data and its array are non-null, so Log and
''' ResetLog need no checks. Every Log or ResetLog call rewrites the whole file through Save.
''' </summary>
Public Class LogItemsManager
    Private Const _LogFilename As String = "logitems.json"
    Private _Data As LogItems
    Private Shared _Instance As LogItemsManager = Nothing


#Region "Properties"

    Public ReadOnly Property Logs As LogItemAction()
        Get
            Return _Data.ActionsSynchError
        End Get
    End Property

#End Region

#Region "Constructors"

    Private Sub New()

    End Sub

#End Region

#Region "Interface"

    Public Sub ResetLog()
        _Data.ActionsSynchError = New LogItemAction() {}
        Save()
    End Sub

    Public Sub Log(actObjet As String, actDate As String, actType As String, actClient As String, actFichier As String)
        Dim item As New LogItemAction With {
            .Date = actDate,
            .Objet = actObjet,
            .Client = actClient,
            .Type = actType,
            .Fichier = actFichier
        }

        ' Grows the array by one slot and puts the new entry last; Save then reorders the whole
        ' list.
        Array.Resize(_Data.ActionsSynchError, _Data.ActionsSynchError.Length + 1)
        _Data.ActionsSynchError(_Data.ActionsSynchError.Length - 1) = item

        Save()

    End Sub

    Public Shared Function GetInstance() As LogItemsManager

        If _Instance Is Nothing Then
            _Instance = New LogItemsManager
            _Instance.Load()
        End If
        Return _Instance

    End Function

#End Region

#Region "Private methods"

    Private Sub Save()
        If _Data IsNot Nothing AndAlso _Data.ActionsSynchError IsNot Nothing Then
            ' Sorts by the Date string in descending order, so the newest entry comes first only
            ' when the date text sorts chronologically. Logs then returns this new array.
            _Data.ActionsSynchError = _Data.ActionsSynchError.OrderByDescending(Function(b) b.Date).ToArray
        End If
        FileTools.Save(Of LogItems)(_LogFilename, _Data)
    End Sub

    Private Sub Load()
        _Data = FileTools.Load(Of LogItems)(_LogFilename)
        If _Data Is Nothing Then
            _Data = New LogItems
            Save()
        End If
        If _Data.ActionsSynchError Is Nothing Then
            _Data.ActionsSynchError = New LogItemAction() {}
            Save()
        End If
    End Sub

#End Region

End Class
