' Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook). It is not Outlook: it
' keeps one mail store in memory, read from a JSON file of this stand-in's own format and written
' back to it whenever an item is saved, moved, removed or sent. Only what the add-in calls is here.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem = 0
        olAppointmentItem = 1
        olContactItem = 2
    End Enum

    Public Enum OlDefaultFolders
        olFolderSentMail = 5
        olFolderInbox = 6
        olFolderCalendar = 9
        olFolderContacts = 10
        olFolderDrafts = 16
    End Enum

    Public Enum OlUserPropertyType
        olText = 1
        olDateTime = 5
    End Enum

    Public Enum OlExchangeConnectionMode
        olNoExchange = 0
        olOffline = 100
        olOnline = 800
    End Enum

    Public Enum OlImportance
        olImportanceLow = 0
        olImportanceNormal = 1
        olImportanceHigh = 2
    End Enum

    Public Enum OlAddressEntryUserType
        olExchangeUserAddressEntry = 0
        olExchangeDistributionListAddressEntry = 1
        olSmtpAddressEntry = 30
    End Enum

    Public Enum OlSaveAsType
        olMSG = 3
    End Enum

    Public Enum OlFormRegionMode
        olFormRegionRead = 0
        olFormRegionCompose = 1
    End Enum

    Public Enum OlFormRegionSize
        olFormRegionTypeSeparate = 0
        olFormRegionTypeAdjoining = 1
    End Enum

    ''' <summary>The store file: the current user and the folder tree.</summary>
    <JsonObject(MemberSerialization.OptIn)>
    Public Class StoreData
        <JsonProperty("name")> Public Property Name As String = "Outlook"
        <JsonProperty("connectionMode")> Public Property ConnectionMode As OlExchangeConnectionMode = OlExchangeConnectionMode.olOnline
        <JsonProperty("currentUser")> Public Property CurrentUser As New Recipient
        <JsonProperty("folders")> Public Property Folders As New List(Of Folder)
    End Class

    Public Class Application
        Private ReadOnly _Path As String
        Private ReadOnly _Lock As New Object
        Friend ReadOnly Data As StoreData
        Private _ActiveExplorer As Explorer
        ''' <summary>The open inspectors, the one activated last at the end.</summary>
        Private ReadOnly _OpenInspectors As New List(Of Inspector)

        ''' <summary>The one application of this process; items reach their store through it.</summary>
        Public Shared Property Current As Application

        Public ReadOnly Property Session As [NameSpace]
        Public ReadOnly Property Inspectors As New Inspectors
        Public ReadOnly Property Explorers As New Explorers

        ''' <summary>Called with each inspector that opens, after NewInspector (the host's window).</summary>
        Public Property InspectorOpened As Action(Of Inspector)

        Public Sub New(storePath As String)
            _Path = storePath
            Data = JsonConvert.DeserializeObject(Of StoreData)(IO.File.ReadAllText(storePath))
            For Each f In Data.Folders
                f.Attach(Nothing)
            Next
            Session = New [NameSpace](Me)
            Current = Me
            _ActiveExplorer = New Explorer With {.CurrentFolder = Session.GetDefaultFolder(OlDefaultFolders.olFolderInbox)}
        End Sub

        Public Function GetNamespace(type As String) As [NameSpace]
            Return Session
        End Function

        Public Function ActiveExplorer() As Explorer
            Return _ActiveExplorer
        End Function

        ''' <summary>The inspector the user works in: the one activated last of those still open.</summary>
        Public Function ActiveInspector() As Inspector
            Return _OpenInspectors.LastOrDefault()
        End Function

        Friend Sub Activate(inspector As Inspector)
            If _OpenInspectors.Remove(inspector) Then _OpenInspectors.Add(inspector)
        End Sub

        Public Function CreateItem(type As OlItemType) As Object
            Select Case type
                Case OlItemType.olAppointmentItem
                    Return New AppointmentItem
                Case OlItemType.olContactItem
                    Return New ContactItem
                Case Else
                    Return New MailItem With {.Sent = False, .UnRead = False}
            End Select
        End Function

        ''' <summary>Opens an inspector on the item, as Outlook does for Display or a double-click.</summary>
        Public Function Display(item As OutlookItem) As Inspector
            Dim inspector As New Inspector(item, Me)
            _OpenInspectors.Add(inspector)
            AddHandler inspector.Close, Sub() _OpenInspectors.Remove(inspector)
            Inspectors.RaiseNewInspector(inspector)
            If InspectorOpened IsNot Nothing Then InspectorOpened.Invoke(inspector)
            Return inspector
        End Function

        ''' <summary>Raised after each write of the store, for the windows that show it.</summary>
        Public Event StoreChanged As EventHandler

        ''' <summary>Writes the whole store back to its file.</summary>
        Public Sub SaveStore()
            SyncLock _Lock
                IO.File.WriteAllText(_Path, JsonConvert.SerializeObject(Data, Formatting.Indented))
            End SyncLock
            RaiseEvent StoreChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Every folder of the store, depth first.</summary>
        Public Function AllFolders() As IEnumerable(Of MAPIFolder)
            Dim result As New List(Of MAPIFolder)
            Dim walk As Action(Of IEnumerable(Of Folder)) = Nothing
            walk = Sub(list)
                       For Each f In list
                           result.Add(f)
                           walk(f.SubFolders)
                       Next
                   End Sub
            walk(Data.Folders)
            Return result
        End Function
    End Class

    Public Class [NameSpace]
        Private ReadOnly _App As Application

        Friend Sub New(app As Application)
            _App = app
        End Sub

        Public ReadOnly Property CurrentUser As Recipient
            Get
                Return _App.Data.CurrentUser
            End Get
        End Property

        ''' <summary>
        ''' The setter has no counterpart in Outlook, where ExchangeConnectionMode is read-only.
        ''' </summary>
        Public Property ExchangeConnectionMode As OlExchangeConnectionMode
            Get
                Return _App.Data.ConnectionMode
            End Get
            Set(value As OlExchangeConnectionMode)
                _App.Data.ConnectionMode = value
            End Set
        End Property

        Private Shared ReadOnly _DefaultNames As New Dictionary(Of OlDefaultFolders, String) From {
            {OlDefaultFolders.olFolderInbox, "Boîte de réception"}, {OlDefaultFolders.olFolderSentMail, "Éléments envoyés"},
            {OlDefaultFolders.olFolderCalendar, "Calendrier"}, {OlDefaultFolders.olFolderContacts, "Contacts"},
            {OlDefaultFolders.olFolderDrafts, "Brouillons"}}

        ''' <summary>The top folder of that kind, created when the store has none.</summary>
        Public Function GetDefaultFolder(type As OlDefaultFolders) As MAPIFolder
            Dim folder = _App.Data.Folders.FirstOrDefault(Function(f) f.Kind = type)
            If folder Is Nothing Then
                folder = New Folder With {.Name = _DefaultNames(type), .Kind = type}
                folder.Attach(Nothing)
                _App.Data.Folders.Add(folder)
            End If
            Return folder
        End Function
    End Class

    ''' <summary>A folder of the store; Folder and MAPIFolder are one thing here.</summary>
    <JsonObject(MemberSerialization.OptIn)>
    Public Class MAPIFolder
        <JsonProperty("name")> Public Property Name As String
        ''' <summary>The default folder this is, or the kind of items it holds.</summary>
        <JsonProperty("kind")> Public Property Kind As OlDefaultFolders = OlDefaultFolders.olFolderInbox
        <JsonProperty("userDefinedProperties")> Public Property DefinedNames As New List(Of String)
        <JsonProperty("folders")> Public Property SubFolders As New List(Of Folder)
        <JsonProperty("items", ItemConverterType:=GetType(ItemConverter))> Public Property Content As New List(Of OutlookItem)

        Public Property Parent As MAPIFolder

        Friend Sub Attach(parent As MAPIFolder)
            Me.Parent = parent
            For Each i In Content
                i.Parent = Me
            Next
            For Each f In SubFolders
                f.Attach(Me)
            Next
        End Sub

        Public ReadOnly Property FullFolderPath As String
            Get
                If Parent Is Nothing Then Return "\\" & Application.Current.Data.Name & "\" & Name
                Return Parent.FullFolderPath & "\" & Name
            End Get
        End Property

        Public ReadOnly Property Folders As New Folders(Me)

        Public ReadOnly Property Items As Items
            Get
                Return New Items(Me, Content)
            End Get
        End Property

        Public ReadOnly Property UserDefinedProperties As New UserDefinedProperties(Me)
    End Class

    Public Class Folder
        Inherits MAPIFolder
    End Class

    Public Class Folders
        Implements IEnumerable

        Private ReadOnly _Owner As MAPIFolder

        Friend Sub New(owner As MAPIFolder)
            _Owner = owner
        End Sub

        ''' <summary>
        ''' Nothing checks for an existing subfolder of the same name, unlike Outlook, which raises
        ''' an error; the type left out gives an Inbox-kind folder here rather than one of the
        ''' parent's kind.
        ''' </summary>
        Public Function Add(name As String, Optional type As OlDefaultFolders = OlDefaultFolders.olFolderInbox) As MAPIFolder
            Dim folder As New Folder With {.Name = name, .Kind = type}
            folder.Attach(_Owner)
            _Owner.SubFolders.Add(folder)
            Application.Current.SaveStore()
            Return folder
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _Owner.SubFolders.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Owner.SubFolders.ToList().GetEnumerator()
        End Function
    End Class

    Public Class UserDefinedProperties
        Private ReadOnly _Owner As MAPIFolder

        Friend Sub New(owner As MAPIFolder)
            _Owner = owner
        End Sub

        ''' <summary>
        ''' Find and Add hand back the bare name string instead of a UserDefinedProperty object. Add
        ''' also ignores the type, display format and formula it is given.
        ''' </summary>
        Public Function Find(name As String) As Object
            Return If(_Owner.DefinedNames.Contains(name), name, Nothing)
        End Function

        Public Function Add(name As String, type As OlUserPropertyType, Optional displayFormat As Object = Nothing, Optional formula As Object = Nothing) As Object
            If Not _Owner.DefinedNames.Contains(name) Then _Owner.DefinedNames.Add(name)
            Return name
        End Function
    End Class

    ''' <summary>A collection of Outlook's kind: indexes start at 1, enumeration runs on a copy.</summary>
    Public MustInherit Class OneBasedCollection
        Implements IEnumerable

        Private ReadOnly _Values As IList

        Protected Sub New(values As IList)
            _Values = values
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Values.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Object
            Get
                Return _Values(index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New ArrayList(_Values).GetEnumerator()
        End Function
    End Class

    ''' <summary>The items of a folder, or those that Restrict kept.</summary>
    Public Class Items
        Inherits OneBasedCollection

        Private ReadOnly _Folder As MAPIFolder
        Private ReadOnly _List As List(Of OutlookItem)

        Friend Sub New(folder As MAPIFolder, list As List(Of OutlookItem))
            MyBase.New(list)
            _Folder = folder
            _List = list
        End Sub

        ''' <summary>
        ''' The removed item leaves the store altogether, whereas Outlook moves a deleted item to
        ''' Deleted Items.
        ''' </summary>
        Public Sub Remove(index As Integer)
            Dim item = _List(index - 1)
            _List.Remove(item)
            item.Delete()
        End Sub

        ''' <summary>
        ''' Keeps the items whose named field equals the value, for filters of the form
        ''' [Name] = 'value' or [Name] = "value" (quotes doubled inside). The name is a user
        ''' property of the item or one of its own properties.
        ''' </summary>
        Public Function Restrict(filter As String) As Items
            ' Only a single equality test on one field is understood, and anything else throws.
            ' Outlook's Restrict takes full filters, with AND, OR and comparisons.
            Dim m = System.Text.RegularExpressions.Regex.Match(filter, "^\s*\[([^\]]+)\]\s*=\s*(?:'((?:[^']|'')*)'|""((?:[^""]|"""")*)"")\s*$")
            If Not m.Success Then Throw New ArgumentException("Filtre non pris en charge : " & filter)
            Dim name = m.Groups(1).Value
            Dim value = If(m.Groups(2).Success, m.Groups(2).Value.Replace("''", "'"), m.Groups(3).Value.Replace("""""", """"))
            Return New Items(_Folder, _List.Where(Function(i) String.Equals(CStr(i.FieldValue(name)), value)).ToList())
        End Function
    End Class

    Public Class UserProperty
        <JsonProperty("name")> Public Property Name As String
        <JsonProperty("type")> Public Property Type As OlUserPropertyType = OlUserPropertyType.olText
        <JsonProperty("value")> Public Property Value As Object
    End Class

    Public Class UserProperties
        Inherits List(Of UserProperty)

        ''' <summary>The property of that name, or Nothing.</summary>
        Default Public Overloads ReadOnly Property Item(name As String) As UserProperty
            Get
                Return Find(name)
            End Get
        End Property

        Public Overloads Function Find(name As String) As UserProperty
            Return Me.FirstOrDefault(Function(p) p.Name = name)
        End Function

        ''' <summary>
        ''' The addToFolderFields and displayFormat arguments are ignored. Outlook adds the property
        ''' to the folder's fields when addToFolderFields is True.
        ''' </summary>
        Public Overloads Function Add(name As String, type As OlUserPropertyType, Optional addToFolderFields As Boolean = True, Optional displayFormat As Object = Nothing) As UserProperty
            Dim p As New UserProperty With {.Name = name, .Type = type, .Value = If(type = OlUserPropertyType.olDateTime, CObj(DateTime.MinValue), "")}
            MyBase.Add(p)
            Return p
        End Function
    End Class

    ''' <summary>Reads the MAPI properties that the add-in asks for by their tags.</summary>
    Public Class PropertyAccessor
        Private ReadOnly _Owner As Object

        Friend Sub New(owner As Object)
            _Owner = owner
        End Sub

        ''' <summary>
        ''' Only the four schema tags listed are answered, and any other tag throws. Outlook's
        ''' PropertyAccessor reads any property the item carries.
        ''' </summary>
        Public Function GetProperty(schemaName As String) As Object
            Dim tag = schemaName.Substring(schemaName.LastIndexOf("/"c) + 1).ToLowerInvariant()
            Select Case tag
                Case "0x37010102"
                    Return DirectCast(_Owner, Attachment).Data
                Case "0x37050003"
                    Return DirectCast(_Owner, Attachment).Method
                Case "0x37140003"
                    Return DirectCast(_Owner, Attachment).Flags
                Case "0x007d001e"
                    Return If(DirectCast(_Owner, MailItem).Headers, "")
            End Select
            Throw New ArgumentException("Propriété inconnue : " & schemaName)
        End Function
    End Class

    Public Class Attachment
        <JsonProperty("fileName")> Public Property FileName As String
        <JsonProperty("data")> Public Property Data As Byte() = {}
        ''' <summary>1: attached by value; 5: an embedded item.</summary>
        <JsonProperty("method")> Public Property Method As Integer = 1
        ''' <summary>4: shown inline in the body.</summary>
        <JsonProperty("flags")> Public Property Flags As Integer = 0

        Public ReadOnly Property PropertyAccessor As PropertyAccessor
            Get
                Return New PropertyAccessor(Me)
            End Get
        End Property
    End Class

    Public Class Attachments
        Inherits List(Of Attachment)

        ''' <summary>
        ''' Only a file path is taken, and its bytes are read at once. Outlook's Attachments.Add
        ''' also takes an item as source, plus the Type, Position and DisplayName arguments.
        ''' </summary>
        Public Overloads Function Add(source As String) As Attachment
            Dim a As New Attachment With {.FileName = IO.Path.GetFileName(source), .Data = IO.File.ReadAllBytes(source)}
            MyBase.Add(a)
            Return a
        End Function
    End Class

    Public Class ExchangeUser
        Public Property Name As String
        Public Property PrimarySmtpAddress As String
    End Class

    Public Class ExchangeDistributionList
        Public Property Name As String
        Public Property PrimarySmtpAddress As String
    End Class

    Public Class AddressEntry
        Public Property Name As String
        Public Property Address As String
        ''' <summary>"SMTP", or "EX" for an Exchange entry.</summary>
        Public Property Type As String
        Public Property SmtpAddress As String
        Public Property IsList As Boolean

        Public ReadOnly Property AddressEntryUserType As OlAddressEntryUserType
            Get
                If Type <> "EX" Then Return OlAddressEntryUserType.olSmtpAddressEntry
                Return If(IsList, OlAddressEntryUserType.olExchangeDistributionListAddressEntry, OlAddressEntryUserType.olExchangeUserAddressEntry)
            End Get
        End Property

        Public Function GetExchangeUser() As ExchangeUser
            If AddressEntryUserType <> OlAddressEntryUserType.olExchangeUserAddressEntry Then Return Nothing
            Return New ExchangeUser With {.Name = Name, .PrimarySmtpAddress = SmtpAddress}
        End Function

        Public Function GetExchangeDistributionList() As ExchangeDistributionList
            If AddressEntryUserType <> OlAddressEntryUserType.olExchangeDistributionListAddressEntry Then Return Nothing
            Return New ExchangeDistributionList With {.Name = Name, .PrimarySmtpAddress = SmtpAddress}
        End Function
    End Class

    Public Class Recipient
        <JsonProperty("name")> Public Property Name As String
        <JsonProperty("address")> Public Property Address As String
        ''' <summary>1 To, 2 CC, 3 BCC.</summary>
        <JsonProperty("type")> Public Property Type As Integer = 1
        <JsonProperty("addressType")> Public Property AddressType As String = "SMTP"
        <JsonProperty("smtpAddress")> Public Property SmtpAddress As String
        <JsonProperty("isList")> Public Property IsList As Boolean

        Public ReadOnly Property AddressEntry As AddressEntry
            Get
                Return New AddressEntry With {.Name = Name, .Address = Address, .Type = AddressType, .SmtpAddress = If(SmtpAddress, Address), .IsList = IsList}
            End Get
        End Property
    End Class

    Public Class Recipients
        Inherits List(Of Recipient)

        Public Overloads Function Add(address As String) As Recipient
            Dim r As New Recipient With {.Name = address, .Address = address}
            MyBase.Add(r)
            Return r
        End Function
    End Class

    ''' <summary>What mails, appointments and contacts share. The store file names its kind by messageClass.</summary>
    <JsonObject(MemberSerialization.OptIn)>
    Public MustInherit Class OutlookItem
        <JsonProperty("messageClass")> Public Property MessageClass As String
        <JsonProperty("subject")> Public Property Subject As String = ""
        <JsonProperty("body")> Public Property Body As String = ""
        <JsonProperty("categories")> Public Property Categories As String = ""
        <JsonProperty("conversationId")> Public Property ConversationID As String = Guid.NewGuid().ToString("N").ToUpperInvariant()
        <JsonProperty("userProperties")> Public Property UserProperties As New UserProperties
        <JsonProperty("attachments")> Public Property Attachments As New Attachments

        ''' <summary>The folder that holds the item; Nothing until it is saved.</summary>
        Public Property Parent As Object

        Public Event Write(ByRef Cancel As Boolean)

        Protected MustOverride ReadOnly Property DefaultFolder As OlDefaultFolders

        ''' <summary>Raises Write; unless a handler cancels, puts a new item in its default folder and writes the store.</summary>
        Public Sub Save()
            Dim cancel As Boolean = False
            RaiseEvent Write(cancel)
            If cancel Then Return
            If Parent Is Nothing Then PutIn(Application.Current.Session.GetDefaultFolder(DefaultFolder))
            Application.Current.SaveStore()
        End Sub

        Friend Sub PutIn(folder As MAPIFolder)
            If Parent IsNot Nothing Then DirectCast(Parent, MAPIFolder).Content.Remove(Me)
            folder.Content.Add(Me)
            Parent = folder
        End Sub

        ''' <summary>Takes the item out of its folder into the other one and returns it.</summary>
        Public Function Move(destination As MAPIFolder) As Object
            PutIn(destination)
            Application.Current.SaveStore()
            Return Me
        End Function

        ''' <summary>
        ''' The item is simply dropped from its folder and the store, instead of going to Deleted
        ''' Items as in Outlook.
        ''' </summary>
        Public Sub Delete()
            If Parent IsNot Nothing Then DirectCast(Parent, MAPIFolder).Content.Remove(Me)
            Parent = Nothing
            Application.Current.SaveStore()
        End Sub

        ''' <summary>A new item with the same fields, in the same folder.</summary>
        Public Function Copy() As Object
            Dim clone = DirectCast(JObject.FromObject(Me).ToObject(Me.GetType()), OutlookItem)
            clone.ConversationID = ConversationID
            clone.PutIn(If(Parent, Application.Current.Session.GetDefaultFolder(DefaultFolder)))
            Application.Current.SaveStore()
            Return clone
        End Function

        ''' <summary>
        ''' The modal argument is ignored, so the call never blocks as a modal Display does in
        ''' Outlook.
        ''' </summary>
        Public Sub Display(Optional modal As Object = False)
            Application.Current.Display(Me)
        End Sub

        ''' <summary>Writes the item to a file, in this stand-in's JSON form whatever the type asked.</summary>
        Public Sub SaveAs(path As String, Optional type As Object = Nothing)
            IO.File.WriteAllText(path, JsonConvert.SerializeObject(Me, Formatting.Indented))
        End Sub

        ''' <summary>A user property's value, or else the item's own property of that name (for Restrict).</summary>
        Public Function FieldValue(name As String) As Object
            Dim p = UserProperties.Find(name)
            If p IsNot Nothing Then Return p.Value
            Dim info = Me.GetType().GetProperty(name)
            Return If(info Is Nothing, Nothing, info.GetValue(Me))
        End Function
    End Class

    <JsonObject(MemberSerialization.OptIn)>
    Public Class MailItem
        Inherits OutlookItem

        Public Sub New()
            MessageClass = "IPM.Note"
        End Sub

        <JsonProperty("senderName")> Public Property SenderName As String
        <JsonProperty("senderEmailAddress")> Public Property SenderEmailAddress As String
        <JsonProperty("senderEmailType")> Public Property SenderEmailType As String = "SMTP"
        <JsonProperty("senderSmtpAddress")> Public Property SenderSmtpAddress As String
        <JsonProperty("recipients")> Public Property Recipients As New Recipients
        <JsonProperty("receivedTime")> Public Property ReceivedTime As DateTime
        <JsonProperty("importance")> Public Property Importance As OlImportance = OlImportance.olImportanceNormal
        <JsonProperty("unread")> Public Property UnRead As Boolean = True
        <JsonProperty("htmlBody")> Public Property HTMLBody As String = ""
        <JsonProperty("headers")> Public Property Headers As String
        ''' <summary>False for a mail being written.</summary>
        <JsonProperty("sent")> Public Property Sent As Boolean = True

        Protected Overrides ReadOnly Property DefaultFolder As OlDefaultFolders
            Get
                Return OlDefaultFolders.olFolderDrafts
            End Get
        End Property

        Public ReadOnly Property Sender As AddressEntry
            Get
                Return New AddressEntry With {.Name = SenderName, .Address = SenderEmailAddress, .Type = SenderEmailType, .SmtpAddress = If(SenderSmtpAddress, SenderEmailAddress)}
            End Get
        End Property

        Public ReadOnly Property PropertyAccessor As PropertyAccessor
            Get
                Return New PropertyAccessor(Me)
            End Get
        End Property

        ''' <summary>Sends the mail from the current user: it leaves its folder for Sent Items.</summary>
        Public Sub Send()
            ' The mail lands in Sent Items at once, stamped with the current user as sender. There
            ' is no Outbox step and no ItemSend event on Application as in Outlook.
            Dim user = Application.Current.Session.CurrentUser
            SenderName = user.Name
            SenderEmailAddress = user.Address
            SenderEmailType = user.AddressType
            SenderSmtpAddress = user.SmtpAddress
            ReceivedTime = DateTime.Now
            Sent = True
            UnRead = False
            PutIn(Application.Current.Session.GetDefaultFolder(OlDefaultFolders.olFolderSentMail))
            Application.Current.SaveStore()
        End Sub
    End Class

    <JsonObject(MemberSerialization.OptIn)>
    Public Class AppointmentItem
        Inherits OutlookItem

        Private _Start As DateTime = DateTime.Today.AddHours(DateTime.Now.Hour + 1)
        Private _End As DateTime = DateTime.Today.AddHours(DateTime.Now.Hour + 1.5)

        Public Sub New()
            MessageClass = "IPM.Appointment"
        End Sub

        ''' <summary>Moving the start moves the end too, keeping the duration.</summary>
        <JsonProperty("start")> Public Property Start As DateTime
            Get
                Return _Start
            End Get
            Set(value As DateTime)
                _End = value + (_End - _Start)
                _Start = value
            End Set
        End Property

        <JsonProperty("end")> Public Property [End] As DateTime
            Get
                Return _End
            End Get
            Set(value As DateTime)
                _End = value
            End Set
        End Property

        <JsonProperty("location")> Public Property Location As String = ""
        <JsonProperty("reminderSet")> Public Property ReminderSet As Boolean = True

        Protected Overrides ReadOnly Property DefaultFolder As OlDefaultFolders
            Get
                Return OlDefaultFolders.olFolderCalendar
            End Get
        End Property
    End Class

    <JsonObject(MemberSerialization.OptIn)>
    Public Class ContactItem
        Inherits OutlookItem

        Public Sub New()
            MessageClass = "IPM.Contact"
        End Sub

        <JsonProperty("fullName")> Public Property FullName As String = ""
        <JsonProperty("businessAddressStreet")> Public Property BusinessAddressStreet As String = ""
        <JsonProperty("businessAddressPostalCode")> Public Property BusinessAddressPostalCode As String = ""
        <JsonProperty("businessAddressCity")> Public Property BusinessAddressCity As String = ""
        <JsonProperty("email1Address")> Public Property Email1Address As String = ""
        <JsonProperty("businessTelephoneNumber")> Public Property BusinessTelephoneNumber As String = ""

        Protected Overrides ReadOnly Property DefaultFolder As OlDefaultFolders
            Get
                Return OlDefaultFolders.olFolderContacts
            End Get
        End Property
    End Class

    ''' <summary>Reads an item of the store file as the class its messageClass names.</summary>
    Friend Class ItemConverter
        Inherits JsonConverter

        Public Overrides ReadOnly Property CanWrite As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Function CanConvert(objectType As Type) As Boolean
            Return GetType(OutlookItem).IsAssignableFrom(objectType)
        End Function

        Public Overrides Function ReadJson(reader As JsonReader, objectType As Type, existingValue As Object, serializer As JsonSerializer) As Object
            Dim o = JObject.Load(reader)
            Dim messageClass = CStr(o("messageClass"))
            Dim item As OutlookItem
            If messageClass.StartsWith("IPM.Appointment") Then
                item = New AppointmentItem
            ElseIf messageClass.StartsWith("IPM.Contact") Then
                item = New ContactItem
            Else
                item = New MailItem
            End If
            serializer.Populate(o.CreateReader(), item)
            Return item
        End Function

        Public Overrides Sub WriteJson(writer As JsonWriter, value As Object, serializer As JsonSerializer)
            Throw New NotSupportedException()
        End Sub
    End Class

    ''' <summary>The items selected in an explorer.</summary>
    Public Class Selection
        Inherits OneBasedCollection

        Public Sub New(items As IEnumerable)
            MyBase.New(items.Cast(Of Object)().ToList())
        End Sub
    End Class

    Public Class Explorer
        Private _CurrentFolder As MAPIFolder

        Public Property Selection As New Selection(New Object() {})

        Public Event FolderSwitch()
        Public Event SelectionChange()

        ''' <summary>Changing the folder clears the selection and raises FolderSwitch.</summary>
        Public Property CurrentFolder As MAPIFolder
            Get
                Return _CurrentFolder
            End Get
            Set(value As MAPIFolder)
                _CurrentFolder = value
                Selection = New Selection(New Object() {})
                RaiseEvent FolderSwitch()
            End Set
        End Property

        Public Sub SelectItems(items As IEnumerable)
            Selection = New Selection(items)
            RaiseEvent SelectionChange()
        End Sub
    End Class

    Public Class Explorers
        ''' <summary>
        ''' Nothing here ever raises NewExplorer, whereas Outlook raises it when a new explorer
        ''' window opens.
        ''' </summary>
        Public Event NewExplorer(Explorer As Explorer)
    End Class

    Public Class Inspector
        Private ReadOnly _Application As Application
        Public ReadOnly Property CurrentItem As Object

        Public Event Close()

        Friend Sub New(item As Object, application As Application)
            CurrentItem = item
            _Application = application
        End Sub

        ''' <summary>Its window comes to the front: it is the application's ActiveInspector.</summary>
        Public Sub Activate()
            _Application.Activate(Me)
        End Sub

        ''' <summary>The window of the inspector closes.</summary>
        Public Sub RaiseClose()
            RaiseEvent Close()
        End Sub
    End Class

    Public Class Inspectors
        Public Event NewInspector(Inspector As Inspector)

        Friend Sub RaiseNewInspector(inspector As Inspector)
            RaiseEvent NewInspector(inspector)
        End Sub
    End Class

    ''' <summary>Outlook's side of a form region shown in an inspector.</summary>
    Public Class FormRegion
        Public Property Inspector As Inspector
    End Class

End Namespace
