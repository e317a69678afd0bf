' Stand-in for the VSTO add-in runtime (Microsoft.Office.Tools, .Outlook, .Ribbon and
' Microsoft.VisualStudio.Tools.Applications.Runtime): only what the add-in's classes use. The host
' program of this stand-in (Host.vb) plays the part of Outlook's add-in loader.
Imports Microsoft.Office.Interop.Outlook

Namespace Microsoft.VisualStudio.Tools.Applications.Runtime

    ''' <summary>Marks the class that the runtime creates as the add-in.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class StartupObjectAttribute
        Inherits Attribute

        Public Sub New(index As Integer)
        End Sub
    End Class

    ''' <summary>Data caching of documents; an Outlook add-in has none, so DataHost is Nothing.</summary>
    Public Interface ICachedDataHost
        ReadOnly Property IsCacheInitialized As Boolean
        Sub FillCachedData(hostItem As Object)
        Sub StartCaching(hostItem As Object, memberName As String)
        Sub StopCaching(hostItem As Object, memberName As String)
        Function IsCached(hostItem As Object, memberName As String) As Boolean
        Function NeedsFill(hostItem As Object, memberName As String) As Boolean
    End Interface

End Namespace

Namespace Microsoft.Office.Tools

    Public MustInherit Class AddInBase
        Private ReadOnly _ServiceProvider As IServiceProvider

        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Protected Sub New(factory As Object, serviceProvider As IServiceProvider, primaryCookie As String, identifier As String)
            _ServiceProvider = serviceProvider
        End Sub

        Protected ReadOnly Property DataHost As Microsoft.VisualStudio.Tools.Applications.Runtime.ICachedDataHost
            Get
                Return Nothing
            End Get
        End Property

        Protected Function GetHostItem(Of T)(type As Type, name As String) As T
            Return CType(_ServiceProvider.GetService(type), T)
        End Function

        Protected Overridable Sub Initialize()
        End Sub

        Protected Overridable Sub InitializeDataBindings()
        End Sub

        Protected Overridable Sub FinishInitialization()
        End Sub

        Protected Overridable Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub

        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub

        Protected Overridable Function CreateRibbonExtensibilityObject() As Microsoft.Office.Core.IRibbonExtensibility
            Return Nothing
        End Function

        ''' <summary>What the runtime does when Outlook loads the add-in: initialisation, then startup.</summary>
        Public Sub RunStartup()
            ' OnStartup is not called here, so the Startup event is raised only if an override of
            ' FinishInitialization calls it; with the empty base methods, RunStartup raises
            ' nothing.
            Initialize()
            InitializeDataBindings()
            FinishInitialization()
        End Sub

        Public Sub RunShutdown()
            OnShutdown()
        End Sub

        ''' <summary>Outlook asking the add-in for its ribbon.</summary>
        Public Function RequestRibbon() As Microsoft.Office.Core.IRibbonExtensibility
            Return CreateRibbonExtensibilityObject()
        End Function
    End Class

    Public Class CustomTaskPane
        Private _Visible As Boolean

        Public Property Control As UserControl
        Public Property Title As String
        Public Property Window As Object
        Public Property Width As Integer = 250

        Public Event VisibleChanged As EventHandler

        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(value As Boolean)
                _Visible = value
                RaiseEvent VisibleChanged(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    Public Class CustomTaskPaneCollection
        Implements IDisposable, IEnumerable

        Private ReadOnly _Panes As New List(Of CustomTaskPane)

        Public Function Add(control As UserControl, title As String, window As Object) As CustomTaskPane
            Dim pane As New CustomTaskPane With {.Control = control, .Title = title, .Window = window}
            _Panes.Add(pane)
            Return pane
        End Function

        Public Function Remove(pane As CustomTaskPane) As Boolean
            Return _Panes.Remove(pane)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _Panes.Count
            End Get
        End Property

        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Panes.ToList().GetEnumerator()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _Panes.Clear()
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Ribbon

    Public Class RibbonFactory
    End Class

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonCollectionBase
        Private ReadOnly _Factory As RibbonFactory

        Public Sub New(factory As RibbonFactory)
            _Factory = factory
        End Sub

        Protected Function GetRibbonContextCollection(Of T)(context As Object) As T
            Return CType(CObj(Me), T)
        End Function
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Outlook

    Public Enum FormRegionType
        Adjoining = 0
        Separate = 1
        Replacement = 2
        ReplaceAll = 3
    End Enum

    Public Enum FormRegionKindConstants
        Ofs = 0
        WindowsForms = 1
    End Enum

    <AttributeUsage(AttributeTargets.Class, AllowMultiple:=True)>
    Public Class FormRegionMessageClassAttribute
        Inherits Attribute

        Public Const AppointmentItem As String = "IPM.Appointment"
        Public Const MailItem As String = "IPM.Note"
        Public Const ContactItem As String = "IPM.Contact"

        Public ReadOnly Property MessageClass As String

        Public Sub New(messageClass As String)
            Me.MessageClass = messageClass
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class FormRegionNameAttribute
        Inherits Attribute

        Public ReadOnly Property Name As String

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class FormRegionManifestIcons
        Public Property Page As Image
    End Class

    Public Class FormRegionManifest
        Public Property ExactMessageClass As Boolean
        Public Property FormRegionName As String
        Public Property FormRegionType As FormRegionType = FormRegionType.Adjoining
        Public Property Title As String
        Public Property DisplayAfter As String
        Public Property LoadLegacyForm As Boolean
        Public ReadOnly Property Icons As New FormRegionManifestIcons
    End Class

    Public Class FormRegionInitializingEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public ReadOnly Property OutlookItem As Object
        Public ReadOnly Property FormRegionMode As OlFormRegionMode
        Public ReadOnly Property FormRegionSize As OlFormRegionSize

        Public Sub New(outlookItem As Object, mode As OlFormRegionMode, size As OlFormRegionSize, cancel As Boolean)
            MyBase.New(cancel)
            Me.OutlookItem = outlookItem
            FormRegionMode = mode
            FormRegionSize = size
        End Sub
    End Class

    Public Delegate Sub FormRegionInitializingEventHandler(sender As Object, e As FormRegionInitializingEventArgs)

    Public Interface IFormRegion
        ReadOnly Property OutlookFormRegion As FormRegion
    End Interface

    Public Interface IFormRegionFactory
        Event FormRegionInitializing As FormRegionInitializingEventHandler
        ReadOnly Property Manifest As FormRegionManifest
        ReadOnly Property Kind As FormRegionKindConstants
        Function CreateFormRegion(formRegion As FormRegion) As IFormRegion
        Function GetFormRegionStorage(outlookItem As Object, formRegionMode As OlFormRegionMode, formRegionSize As OlFormRegionSize) As Byte()
        Function IsDisplayedForItem(outlookItem As Object, formRegionMode As OlFormRegionMode, formRegionSize As OlFormRegionSize) As Boolean
    End Interface

    ''' <summary>A form region of the add-in: a user control shown in an inspector.</summary>
    Public Class FormRegionBase
        Inherits UserControl
        Implements IFormRegion

        Public Event FormRegionShowing As EventHandler
        Public Event FormRegionClosed As EventHandler

        Public Sub New(factory As Microsoft.Office.Tools.Outlook.Factory, formRegion As FormRegion)
            OutlookFormRegion = formRegion
        End Sub

        Public Property Factory As IFormRegionFactory

        Public ReadOnly Property OutlookFormRegion As FormRegion Implements IFormRegion.OutlookFormRegion

        Public ReadOnly Property OutlookItem As Object
            Get
                Return OutlookFormRegion.Inspector.CurrentItem
            End Get
        End Property

        Public Sub RaiseFormRegionShowing()
            RaiseEvent FormRegionShowing(Me, EventArgs.Empty)
        End Sub

        Public Sub RaiseFormRegionClosed()
            RaiseEvent FormRegionClosed(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class FormRegionCollectionBase
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of IFormRegion)

        Public Sub New(list As IList(Of IFormRegion))
            MyBase.New(list)
        End Sub
    End Class

    ''' <summary>Creates the runtime's objects for the add-in.</summary>
    Public Class Factory
        ''' <summary>The task panes of the add-in, as the host shows them in its windows.</summary>
        Public ReadOnly Property CustomTaskPanes As New Microsoft.Office.Tools.CustomTaskPaneCollection()

        ''' <summary>
        ''' Every call returns the one shared collection and ignores all five arguments, so panes
        ''' added by the add-in can be read back through CustomTaskPanes. The VSTO runtime instead
        ''' builds a collection for the given host item.
        ''' </summary>
        Public Function CreateCustomTaskPaneCollection(host As Object, hostItem As Object, primaryCookie As String, identifier As String, containerComponent As Object) As Microsoft.Office.Tools.CustomTaskPaneCollection
            Return CustomTaskPanes
        End Function

        Public Function CreateFormRegionManifest() As FormRegionManifest
            Return New FormRegionManifest()
        End Function

        Public Function CreateFormRegionInitializingEventArgs(outlookItem As Object, formRegionMode As OlFormRegionMode, formRegionSize As OlFormRegionSize, cancel As Boolean) As FormRegionInitializingEventArgs
            Return New FormRegionInitializingEventArgs(outlookItem, formRegionMode, formRegionSize, cancel)
        End Function

        Public Function GetRibbonFactory() As Microsoft.Office.Tools.Ribbon.RibbonFactory
            Return New Microsoft.Office.Tools.Ribbon.RibbonFactory()
        End Function
    End Class

    Public MustInherit Class OutlookAddInBase
        Inherits Microsoft.Office.Tools.AddInBase

        ''' <summary>The form regions open in each inspector, kept by the host.</summary>
        Public ReadOnly Property OpenFormRegions As New Dictionary(Of Object, List(Of IFormRegion))

        Protected Sub New(factory As Factory, serviceProvider As IServiceProvider, primaryCookie As String, identifier As String)
            MyBase.New(factory, serviceProvider, primaryCookie, identifier)
        End Sub

        Public Function GetFormRegions() As IList(Of IFormRegion)
            Return OpenFormRegions.Values.SelectMany(Function(l) l).ToList()
        End Function

        Public Function GetFormRegions(window As Object, type As Type) As Object
            Dim list As List(Of IFormRegion) = Nothing
            ' A window with no entry in OpenFormRegions gets an empty list rather than an error.
            ' The requested collection type is then built through a constructor that takes an
            ' IList(Of IFormRegion).
            If Not OpenFormRegions.TryGetValue(window, list) Then list = New List(Of IFormRegion)
            Return Activator.CreateInstance(type, New Object() {CType(list, IList(Of IFormRegion))})
        End Function
    End Class

End Namespace
