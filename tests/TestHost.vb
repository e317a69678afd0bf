Imports System.Threading
Imports Newtonsoft.Json.Linq
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' The add-in as the stand-in host loads it, once per test process (Globals refuses a second
''' add-in), on one UI thread that every test body runs on; the ERP stand-in that tests/run starts;
''' and the answers to the message boxes and modal dialogs that the add-in opens.
''' </summary>
Public Module TestHost
    Private _Marshal As Control
    Private _Host As OutlookHost.Host
    Private ReadOnly _Ready As New ManualResetEventSlim()
    Private ReadOnly _StartLock As New Object
    Private ReadOnly _ModalHandlers As New List(Of Func(Of Form, Boolean))

    ''' <summary>The texts of the message boxes shown so far, each closed with OK.</summary>
    Public ReadOnly Property Shown As New List(Of String)

    Public ReadOnly Property Host As OutlookHost.Host
        Get
            Return _Host
        End Get
    End Property

    Public ReadOnly Property App As Outlook.Application
        Get
            Return _Host.Application
        End Get
    End Property

    Public ReadOnly Property ErpPort As String
        Get
            Return Environment.GetEnvironmentVariable("ERP_PORT")
        End Get
    End Property

    ''' <summary>The ERP stand-in's data as it wrote it after its last change.</summary>
    Public Function Erp() As JObject
        Return JObject.Parse(IO.File.ReadAllText(Environment.GetEnvironmentVariable("ERP_DATA")))
    End Function

    ''' <summary>Runs a test body on the UI thread that the add-in lives on.</summary>
    Public Sub Run(body As System.Action)
        SyncLock _StartLock
            If _Marshal Is Nothing Then Start()
        End SyncLock
        Dim failure As Exception = Nothing
        _Marshal.Invoke(Sub()
                            Try
                                body()
                            Catch ex As Exception
                                failure = ex
                            End Try
                        End Sub)
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Private Sub Start()
        Dim thread As New Thread(Sub()
                                     SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                     _Marshal = New Control()
                                     _Marshal.CreateControl()
                                     Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
                                     AddHandler timer.Tick, AddressOf AnswerModals
                                     timer.Start()
                                     _Ready.Set()
                                     System.Windows.Forms.Application.Run()
                                 End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.IsBackground = True
        thread.Start()
        _Ready.Wait()
        _Marshal.Invoke(New System.Action(AddressOf Load))
    End Sub

    Private Sub Load()
        Dim folder As String = IO.Path.GetDirectoryName(GetType(TestHost).Assembly.Location)
        Dim work As String = IO.Path.Combine(IO.Path.GetTempPath(), "addin-tests-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(work)
        Dim storePath As String = IO.Path.Combine(work, "store.json")
        IO.File.Copy(IO.Path.Combine(folder, "data", "store.json"), storePath)
        _Host = OutlookHost.Host.Load(IO.Path.Combine(folder, "OutlookAddIn.dll"), storePath)
        UseSettings("demo", "demo")
    End Sub

    Public Sub UseSettings(user As String, password As String)
        SettingsManager.GetInstance().SetSettings("127.0.0.1", ErpPort, "", user, password, "AFF", "TEST", True, True,
                                                  SynchronizationRange.synchAll, SynchronizationRange.synchAll, 60, False)
    End Sub

    ''' <summary>Has the next open form of that type handled by the action (for modal dialogs).</summary>
    Public Sub WhenOpen(Of T As Form)(action As System.Action(Of T))
        _ModalHandlers.Add(Function(f)
                               If Not TypeOf f Is T Then Return False
                               action(DirectCast(f, T))
                               Return True
                           End Function)
    End Sub

    ''' <summary>Pumps the UI thread until the condition holds, for work done in the background.</summary>
    Public Sub WaitUntil(condition As Func(Of Boolean), Optional seconds As Integer = 60)
        Dim limit As DateTime = DateTime.Now.AddSeconds(seconds)
        While Not condition()
            If DateTime.Now > limit Then Throw New TimeoutException("condition not met in " & seconds & " s")
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>A left click in the form, through Mono's message queue, as the X server delivers it.</summary>
    Public Sub Click(form As Form)
        Dim xplat As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI")
        Dim msg As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.Msg")
        xplat.GetMethod("PostMessage", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic, Nothing, {GetType(IntPtr), msg, GetType(IntPtr), GetType(IntPtr)}, Nothing).Invoke(Nothing, {form.Handle, [Enum].ToObject(msg, &H201), IntPtr.Zero, IntPtr.Zero})
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Public Function OpenForm(Of T As Form)() As T
        Return System.Windows.Forms.Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    Private Sub AnswerModals(sender As Object, e As EventArgs)
        For Each form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
            If form.GetType().Name = "MessageBoxForm" Then
                ' Mono's message box keeps its text in this field.
                Shown.Add(CStr(form.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(form)))
                form.Close()
            Else
                For Each handler In _ModalHandlers.ToList()
                    If handler(form) Then _ModalHandlers.Remove(handler)
                Next
            End If
        Next
    End Sub

    ''' <summary>An item of the store's folder at that path (names joined by "/").</summary>
    Public Function Folder(path As String) As Outlook.MAPIFolder
        Dim names As String() = path.Split("/"c)
        Dim current As Outlook.MAPIFolder = App.AllFolders().First(Function(f) f.Parent Is Nothing AndAlso f.Name = names(0))
        For Each name In names.Skip(1)
            current = current.SubFolders.First(Function(f) f.Name = name)
        Next
        Return current
    End Function

    ''' <summary>An appointment of the add-in in the Eurêka calendar, as a user leaves it after saving.</summary>
    Public Function NewEurekaAppointment(subject As String, start As DateTime, numClient As String, codeAction As String) As Outlook.AppointmentItem
        Dim item As Outlook.AppointmentItem = App.CreateItem(Outlook.OlItemType.olAppointmentItem)
        item.Categories = OlCategory.AppointmentCategory
        OlAction.MakeEurekaAction(item)
        item.Subject = subject
        item.Start = start
        item.End = start.AddHours(1)
        Dim action As New OlAction(item) With {.NumClient = numClient, .CodeAction = codeAction}
        item.Move(OutlookUtils.GetAppointementFolder(OlFolders.AppointmentFolder))
        item.Save()
        Return item
    End Function

    Public Function Prop(item As Outlook.OutlookItem, name As String) As Object
        Dim p = item.UserProperties.Find(name)
        Return If(p Is Nothing, Nothing, p.Value)
    End Function

    Public Function FindItem(Of T As Outlook.OutlookItem)(folderPath As String, subject As String) As T
        Return Folder(folderPath).Items.Cast(Of Outlook.OutlookItem)().OfType(Of T)().FirstOrDefault(Function(i) i.Subject = subject)
    End Function
End Module
