''' <summary>
''' Holds the add-in's connection, synchronization and email options in one shared instance that is
''' created on first use and backed by a settings file. GetInstance builds the instance once, makes
''' sure the application data folder exists and fills the properties through Load. SetSettings
''' overwrites most properties and saves at once: it copies them into a UserSettingsData record,
''' encrypts the password with CryptTools.CryptAES and packs the three visibility booleans into a
''' Flags bit mask. Load reverses this by Base64-decoding and decrypting the password and unpacking
''' the flags, so both methods must stay in step on fields and encoding.
''' </summary>
Public Class SettingsManager
    ''' <summary>
    ''' Passed unchanged to both FileTools.Save and FileTools.Load, so reads and writes target the
    ''' same file.
    ''' </summary>
    Private Const _UserSettingsFilename As String = "settings.json"

    Public Property Password As String
    Public Property [User] As String
    Public Property Host As String
    ''' <summary>
    ''' These initial values last only until Load or SetSettings runs; Load copies Port, TachesAPPL
    ''' and TachesNDOS from the file even when the stored value is Nothing.
    ''' </summary>
    Public Property Port As String = "48363"
    Public Property MainLibrary As String
    Public Property TachesAPPL As String = "AFF"
    Public Property TachesNDOS As String = "TEST"
    Public Property ActionsSynchronize As Boolean
    Public Property TachesSynchronize As Boolean
    Public Property SynchronizationRange As SynchronizationRange
    Public Property TachesSynchronizationRange As SynchronizationRange
    Public Property UpdateInterval As Integer
    Public Property CRMVisible As Boolean
    Public Property PlanningInterneVisible As Boolean
    Public Property ActionsCommercialesVisible As Boolean
    Public Property EmailsMoveAfterSaveInEureka As Boolean
    Public Property EmailsMoveAfterSaveInEurekaFolder As String
    Public Property EmailsOpenAfterSaveInEureka As Boolean

    ''' <summary>
    ''' Stays Nothing until the first GetInstance call; after that the same instance is returned.
    ''' </summary>
    Private Shared _Instance As SettingsManager = Nothing

    Private Sub New()
    End Sub

    Public Shared Function GetInstance() As SettingsManager
        ' Only on the first call is the folder checked and the file loaded; _Instance is set
        ' before Load, so if Load throws, later calls return this instance without loading again.
        If _Instance Is Nothing Then
            _Instance = New SettingsManager

            If Not FileTools.UserDirectoryExists Then
                FileTools.CreateApplicationDataFolder()
            End If

            _Instance.Load()
        End If

        Return _Instance
    End Function

    ''' <summary>
    ''' CRMVisible, PlanningInterneVisible, ActionsCommercialesVisible and the two
    ''' EmailsMoveAfterSaveInEureka properties are not parameters; their current values are saved as
    ''' they stand, so set them before calling. Leaving appl and ndos out stores empty strings,
    ''' replacing the "AFF" and "TEST" initial values.
    ''' </summary>
    Public Sub SetSettings(ByVal host As String, ByVal port As String, ByVal mainLibrary As String, ByVal user As String, ByVal password As String, Optional ByVal appl As String = "", Optional ByVal ndos As String = "", Optional ByVal synchronizeActions As Boolean = True, Optional ByVal synchronizeTaches As Boolean = True, Optional ByVal synchronizationRangeTaches As SynchronizationRange = SynchronizationRange.synchAll, Optional ByVal synchronizationRange As SynchronizationRange = SynchronizationRange.synchAll, Optional ByVal updateInterval As Integer = 60, Optional ByVal openAfterSaveInEureka As Boolean = True)
        Me.User = user
        Me.Password = password
        Me.Host = host
        Me.Port = port
        Me.MainLibrary = mainLibrary
        Me.SynchronizationRange = synchronizationRange
        Me.UpdateInterval = updateInterval
        Me.ActionsSynchronize = synchronizeActions
        Me.TachesSynchronize = synchronizeTaches
        Me.TachesSynchronizationRange = synchronizationRangeTaches
        Me.TachesAPPL = appl
        Me.TachesNDOS = ndos
        Me.EmailsOpenAfterSaveInEureka = openAfterSaveInEureka

        Dim userSettingsData As New UserSettingsData
        ' Load runs this field through Convert.FromBase64String before DecryptAES, so the stored
        ' value has to be Base64 text.
        userSettingsData.Password = CryptTools.CryptAES(Me.Password)
        userSettingsData.User = Me.User
        userSettingsData.Host = Me.Host
        userSettingsData.Port = Me.Port
        userSettingsData.MainLibrary = Me.MainLibrary
        userSettingsData.SynchronizationRange = Me.SynchronizationRange
        userSettingsData.UpdateInterval = Me.UpdateInterval
        userSettingsData.ActionsSynchronize = Me.ActionsSynchronize
        userSettingsData.TachesAPPL = Me.TachesAPPL
        userSettingsData.TachesNDOS = Me.TachesNDOS
        userSettingsData.TachesSynchronize = synchronizeTaches
        userSettingsData.TachesSynchronizationRange = synchronizationRangeTaches
        userSettingsData.EmailsOpenAfterSaveInEureka = openAfterSaveInEureka
        userSettingsData.EmailsMoveAfterSaveInEureka = Me.EmailsMoveAfterSaveInEureka
        userSettingsData.EmailsMoveAfterSaveInEurekaFolder = Me.EmailsMoveAfterSaveInEurekaFolder

        ' Starts from zero and ORs in one bit per visible feature; for example CRMVisible and
        ' ActionsCommercialesVisible True with PlanningInterneVisible False stores CRM Or
        ' ActionsCommerciales, leaving the PlanningInterne bit clear.
        userSettingsData.Flags = 0
        If CRMVisible Then userSettingsData.Flags = userSettingsData.Flags Or SettingsFlags.CRM
        If PlanningInterneVisible Then userSettingsData.Flags = userSettingsData.Flags Or SettingsFlags.PlanningInterne
        If ActionsCommercialesVisible Then userSettingsData.Flags = userSettingsData.Flags Or SettingsFlags.ActionsCommerciales

        ' The file is rewritten on every SetSettings call, so each call replaces the previously
        ' stored settings as a whole.
        Save(userSettingsData)

    End Sub

    Private Sub Save(ByVal userSettingsData As UserSettingsData)
        FileTools.Save(_UserSettingsFilename, userSettingsData)
    End Sub

    Private Sub Load()
        ' When this returns Nothing, every property keeps its current value, including the Port,
        ' TachesAPPL and TachesNDOS initial values.
        Dim userSettingsData As UserSettingsData = FileTools.Load(Of UserSettingsData)(_UserSettingsFilename)
        If userSettingsData IsNot Nothing Then
            ' A Nothing or malformed Base64 password makes FromBase64String throw, and the
            ' exception leaves Load and GetInstance.
            Dim bytes() As Byte = Convert.FromBase64String(userSettingsData.Password)
            Me.Password = CryptTools.DecryptAES(bytes)
            Me.User = userSettingsData.User
            Me.Host = userSettingsData.Host
            Me.Port = userSettingsData.Port
            Me.MainLibrary = userSettingsData.MainLibrary
            Me.SynchronizationRange = userSettingsData.SynchronizationRange
            Me.UpdateInterval = userSettingsData.UpdateInterval
            Me.ActionsSynchronize = userSettingsData.ActionsSynchronize
            Me.TachesAPPL = userSettingsData.TachesAPPL
            Me.TachesNDOS = userSettingsData.TachesNDOS
            Me.TachesSynchronize = userSettingsData.TachesSynchronize
            Me.TachesSynchronizationRange = userSettingsData.TachesSynchronizationRange
            Me.EmailsMoveAfterSaveInEureka = userSettingsData.EmailsMoveAfterSaveInEureka
            Me.EmailsMoveAfterSaveInEurekaFolder = userSettingsData.EmailsMoveAfterSaveInEurekaFolder
            Me.EmailsOpenAfterSaveInEureka = userSettingsData.EmailsOpenAfterSaveInEureka
            ' A move option without a target folder is switched off, so after Load a True
            ' EmailsMoveAfterSaveInEureka always comes with a non-empty folder.
            If String.IsNullOrEmpty(userSettingsData.EmailsMoveAfterSaveInEurekaFolder) Then
                Me.EmailsMoveAfterSaveInEureka = False
            End If

            ' Each visibility property is True exactly when its bit is set in the stored mask,
            ' mirroring the packing in SetSettings.
            CRMVisible = (userSettingsData.Flags And SettingsFlags.CRM) <> 0
            PlanningInterneVisible = (userSettingsData.Flags And SettingsFlags.PlanningInterne) <> 0
            ActionsCommercialesVisible = (userSettingsData.Flags And SettingsFlags.ActionsCommerciales) <> 0

        End If
    End Sub
End Class
