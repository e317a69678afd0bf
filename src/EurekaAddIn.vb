' Tracks Outlook windows for the add-in and owns its ribbon. Startup stores the Inspectors and
' Explorers collections and the explorer active at that moment in WithEvents fields, which
' connects their events to the handlers below. Each new inspector opened on a mail item gets an
' InspectorWrapper, kept in a dictionary keyed by that inspector. A folder switch in the tracked
' explorer refreshes the ribbon built by CreateRibbonExtensibilityObject.
Imports Microsoft.Office.Tools.Outlook
Imports Microsoft.Office.Tools

Partial Public NotInheritable Class EurekaAddIn

#Region "VARIABLES PRIVEES"

    Private WithEvents _Inspectors As Microsoft.Office.Interop.Outlook.Inspectors
    Private WithEvents _Explorers As Microsoft.Office.Interop.Outlook.Explorers

    ''' <summary>
    ''' Uses the current thread's context, or a new Windows Forms one when there is none.
    ''' </summary>
    Friend SynchronizationContext As Global.System.Threading.SynchronizationContext = If(Global.System.Threading.SynchronizationContext.Current, New Global.System.Windows.Forms.WindowsFormsSynchronizationContext())

    Private _InspectorWrappersValue As New Dictionary(Of Microsoft.Office.Interop.Outlook.Inspector, InspectorWrapper)

    Private WithEvents _CurrentExplorer As Microsoft.Office.Interop.Outlook.Explorer = Nothing

    Private _TaskPane As Microsoft.Office.Tools.CustomTaskPane = Nothing

    ''' <summary>
    ''' Stays Nothing until Office calls CreateRibbonExtensibilityObject, which also makes
    ''' RibbonInstance return Nothing before then.
    ''' </summary>
    Private Shared _RibbonInstance As Ribbon = Nothing

#End Region


#Region "PROPRIETES"


    Public Shared ReadOnly Property RibbonInstance As Ribbon
        Get
            Return EurekaAddIn._RibbonInstance
        End Get
    End Property

    Public ReadOnly Property InspectorWrappers As Dictionary(Of Microsoft.Office.Interop.Outlook.Inspector, InspectorWrapper)
        Get
            Return Me._InspectorWrappersValue
        End Get
    End Property

#End Region

#Region "METHODES PRIVEES"

    Protected Overrides Function CreateRibbonExtensibilityObject() As Microsoft.Office.Core.IRibbonExtensibility

        EurekaAddIn._RibbonInstance = New Ribbon()
        Return EurekaAddIn._RibbonInstance

    End Function

#End Region


#Region "EVENEMENTS"

    Private Sub EurekaAddIn_Startup(sender As Object, e As EventArgs) Handles Me.Startup
        Me._Inspectors = Me.Application.Inspectors
        Me._Explorers = Me.Application.Explorers
        ' Only the explorer active at startup is tracked for FolderSwitch, since NewExplorer does
        ' not reassign this field.
        Me._CurrentExplorer = Me.Application.ActiveExplorer()
    End Sub

    ''' <summary>
    ''' A mail opened in an inspector gets its wrapper, and with it the add-in's task pane.
    ''' </summary>
    Public Sub Inspectors_NewInspector(Inspector As Microsoft.Office.Interop.Outlook.Inspector) Handles _Inspectors.NewInspector
        If TypeOf Inspector.CurrentItem Is Microsoft.Office.Interop.Outlook.MailItem Then
            Me._InspectorWrappersValue.Add(Inspector, New InspectorWrapper(Inspector))
        End If
    End Sub

    Public Sub CurrentExplorer_FolderSwitch() Handles _CurrentExplorer.FolderSwitch

        ' Guards against a folder switch that arrives before the ribbon has been created.
        If Not EurekaAddIn._RibbonInstance Is Nothing Then EurekaAddIn._RibbonInstance.Refresh()

    End Sub

    Public Sub Explorers_NewExplorer() Handles _Explorers.NewExplorer


    End Sub



#End Region

End Class
