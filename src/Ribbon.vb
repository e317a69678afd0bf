' Supplies the Outlook ribbon. Office calls GetCustomUI for the XML definition, which is stored as
' an embedded resource, and then calls the Get*Visible and Btn*_Click methods named in that XML.
' Other code sets the three feature flags through the Set*Visible methods and then calls Refresh,
' which invalidates the ribbon so that Office asks the visibility callbacks again; setting a flag
' alone changes nothing on screen. The email-saving buttons first log in through Login, show a
' wait cursor while they work and report any caught exception in a message box. The parameter,
' synchronization, error and log buttons open dialogs owned by Outlook's main window.
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' ComVisible is required because Office reaches this object and its ribbon callbacks through COM.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)>
Public Class Ribbon
    Implements Microsoft.Office.Core.IRibbonExtensibility

    ''' <summary>
    ''' Holds the IRibbonUI passed to Ribbon_Load. It stays Nothing until Office has loaded the
    ''' ribbon, so Refresh does nothing before then.
    ''' </summary>
    Private _Ribbon As IRibbonUI

    ''' <summary>
    ''' Feature flags read by the visibility callbacks. All of them start False, so every
    ''' feature-dependent control stays hidden until a setter and Refresh have run.
    ''' </summary>
    Private _ActionsCommercialesVisible As Boolean = False
    Private _CRMVisible As Boolean = False
    Private _PlanningInterneVisible As Boolean = False

    Public Function GetCRMVisible() As Boolean
        Return _CRMVisible
    End Function

    ''' <summary>
    ''' Invalidate makes Office drop its cached control state and call the visibility callbacks
    ''' again the next time the ribbon is drawn.
    ''' </summary>
    Public Sub Refresh()
        If _Ribbon IsNot Nothing Then
            _Ribbon.Invalidate()
        End If
    End Sub

    Public Sub SetActionsCommercialesVisible(ByVal value As Boolean)
        _ActionsCommercialesVisible = value
    End Sub

    Public Sub SetPlanningInterneVisible(ByVal value As Boolean)
        _PlanningInterneVisible = value
    End Sub

    Public Sub SetCRMVisible(ByVal value As Boolean)
        _CRMVisible = value
    End Sub

    Public Function GetCalendrierInterneVisible() As Boolean
        Return _PlanningInterneVisible
    End Function

    ''' <summary>
    ''' The ribbonID is ignored, so every Outlook window type gets the same XML. If the resource is
    ''' missing, Nothing is returned.
    ''' </summary>
    Public Function GetCustomUI(ByVal ribbonID As String) As String Implements IRibbonExtensibility.GetCustomUI
        Return GetResourceText("OutlookAddIn.Ribbon.xml")
    End Function

    Public Sub Ribbon_Load(ByVal ribbonUI As IRibbonUI)
        Me._Ribbon = ribbonUI
    End Sub

    ''' <summary>
    ''' Scans the manifest resource names and compares each with the requested name using an
    ''' ordinal, case-insensitive comparison, so a name cased as outlookaddin.ribbon.xml still
    ''' matches. The first match is read to its end, and Nothing comes back when no name matches.
    ''' </summary>
    Private Shared Function GetResourceText(ByVal resourceName As String) As String
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim resourceNames() As String = asm.GetManifestResourceNames()
        For i As Integer = 0 To resourceNames.Length - 1
            If String.Compare(resourceName, resourceNames(i), StringComparison.OrdinalIgnoreCase) = 0 Then
                Using resourceReader As IO.StreamReader = New IO.StreamReader(asm.GetManifestResourceStream(resourceNames(i)))
                    If resourceReader IsNot Nothing Then
                        Return resourceReader.ReadToEnd()
                    End If
                End Using
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Reading ThreadUtils.Instance only creates the synchronization singleton and wires up its
    ''' worker. It doesn't start the loop; that needs Run.
    ''' </summary>
    Private Sub Ribbon_Load(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs)
        Dim d As ThreadUtils = ThreadUtils.Instance
    End Sub

    ''' <summary>
    ''' The last logged error is shown in place of the generic connection message when there is one.
    ''' </summary>
    Private Function Login() As Boolean
        ' Callers go on only when this returns True. A failed login shows a single error box and
        ' returns False.
        Dim ret As Boolean = Synchro.LoginIfNotLogged(True)
        If ret = False Then
            Dim msg As String = Messages.txtErrConnection
            Dim msgLog As String = LogManager.GetInstance.GetLastErrorMessage()
            If msgLog IsNot Nothing Then
                msg = msgLog
            End If
            MessageBox.Show(msg, Messages.txtApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Return ret
    End Function

    Public Sub BtnNewAppointement_Click(control As IRibbonControl)
        ' The category is set before MakeEurekaAction runs. The item is then only displayed,
        ' without being saved, so the user decides whether to keep it.
        Dim appointment As Outlook.AppointmentItem = Globals.EurekaAddIn.Application.CreateItem(Outlook.OlItemType.olAppointmentItem)
        appointment.Categories = OlCategory.AppointmentCategory
        OlAction.MakeEurekaAction(appointment)
        If Not IsNothing(appointment) Then
            appointment.Display(False)
        End If
    End Sub

    Public Sub BtnSendAndSaveCurrentEmail_Click(control As IRibbonControl)
        ' The wait cursor is set before Login so that it also covers the login attempt. It is
        ' restored after the Try whether or not the save succeeded.
        Application.UseWaitCursor = True
        Cursor.Current = Cursors.WaitCursor
        If Login() Then
            Dim activeInspector As Outlook.Inspector = Globals.EurekaAddIn.Application.ActiveInspector
            Try
                Dim com As Outlook.MailItem = ApplicationUtils.ConvertToMailItem(activeInspector.CurrentItem)
                ' The copy is taken before Send, so the item passed to SaveEmail is separate from
                ' the one Outlook is sending. Its first flag is True here, while
                ' BtnSaveCurrentEmail_Click saves the open email without sending it and passes
                ' False.
                Dim mi As Outlook.MailItem = com.Copy()
                com.Send()
                ApplicationUtils.SaveEmail(mi, True, True)
            Catch ex As Exception
                MessageBox.Show(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, Messages.txtApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        Application.UseWaitCursor = False
        Cursor.Current = Cursors.Default
    End Sub

    Public Sub BtnSaveCurrentEmail_Click(control As IRibbonControl)
        Application.UseWaitCursor = True
        Cursor.Current = Cursors.WaitCursor
        If Login() Then
            Dim activeInspector As Outlook.Inspector = Globals.EurekaAddIn.Application.ActiveInspector
            Try
                ApplicationUtils.SaveEmail(ApplicationUtils.ConvertToMailItem(activeInspector.CurrentItem), False, True)
            Catch ex As Exception
                MessageBox.Show(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, Messages.txtApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        Application.UseWaitCursor = False
        Cursor.Current = Cursors.Default
    End Sub

    Public Sub BtnSaveEmail_Click(control As IRibbonControl)
        Application.UseWaitCursor = True
        Cursor.Current = Cursors.WaitCursor
        If Login() Then
            Dim selection As Outlook.Selection = Nothing
            ' When the button is clicked from a context menu, the control's context is the clicked
            ' selection; otherwise the active explorer's current selection is used.
            If TypeOf (control.Context) Is Outlook.Selection Then
                selection = control.Context
            Else
                selection = Globals.EurekaAddIn.Application.ActiveExplorer.Selection
            End If
            If selection IsNot Nothing AndAlso selection.Count > 0 Then
                Try
                    ' The last argument is True only when a single item is selected: one mail
                    ' gives True, while three mails give False for each of them. Because the Try
                    ' encloses the whole loop, an exception skips the remaining items after the
                    ' error box.
                    For Each item In selection
                        ApplicationUtils.SaveEmail(ApplicationUtils.ConvertToMailItem(item), False, selection.Count = 1)
                    Next
                Catch ex As Exception
                    MessageBox.Show(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, Messages.txtApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End If
        Application.UseWaitCursor = False
        Cursor.Current = Cursors.Default
    End Sub

    Public Sub BtnEditTask_Click(control As IRibbonControl)
        Dim selection As Outlook.Selection = OutlookUtils.GetSelection(control)
        If selection IsNot Nothing AndAlso selection.Count > 0 Then
            ' Only the first selected item is considered. The editor opens only for an appointment
            ' recognized as a task, using the NumeroOrdre read through OlTache.
            If TypeOf selection(1) Is Outlook.AppointmentItem AndAlso OlTache.IsEurekaTache(selection(1)) Then
                Dim task As Outlook.AppointmentItem = selection.Item(1)
                Dim tache As New OlTache(task)
                ApplicationUtils.EditTask(tache.NumeroOrdre)
            End If
        End If
    End Sub

    Public Sub BtnNewTask_Click(control As IRibbonControl)
        ApplicationUtils.NewTask()
    End Sub

    ''' <summary>
    ''' These dialogs open modeless with Show, while the log dialog uses ShowDialog and blocks until
    ''' it is closed.
    ''' </summary>
    Public Sub BtnParameter_Click(control As IRibbonControl)
        Dim dlg As New DialogParameter
        dlg.Show(GetWindowHandle())
    End Sub

    Public Sub BtnSynchronization_Click(control As IRibbonControl)
        Dim dlg As New DialogSynchronization
        dlg.Show(GetWindowHandle())
    End Sub

    Public Sub BtnErrors_Click(control As IRibbonControl)
        Dim dlg As New DialogErrors
        dlg.Show(GetWindowHandle())
    End Sub

    Public Sub BtnLogs_Click(control As IRibbonControl)
        Dim dlg As New DialogLog
        dlg.ShowDialog(GetWindowHandle())
    End Sub

    ''' <summary>
    ''' Or and OrElse give the same result on two Booleans. Either feature makes both the
    ''' synchronization button and the appointment group visible.
    ''' </summary>
    Public Function GetSynchroniseVisible(control As IRibbonControl) As Boolean
        Return _PlanningInterneVisible Or _ActionsCommercialesVisible
    End Function

    Public Function GetSaveEmailVisible(control As IRibbonControl) As Boolean
        Return _CRMVisible
    End Function

    Public Function GetGroupEurekaAppointmentVisible(control As IRibbonControl) As Boolean
        Return _ActionsCommercialesVisible OrElse _PlanningInterneVisible
    End Function

    Public Function GetNewAppointmentVisible(control As IRibbonControl) As Boolean
        Return _ActionsCommercialesVisible
    End Function

    Public Function GetNewTasktVisible(control As IRibbonControl) As Boolean
        Return _PlanningInterneVisible
    End Function

    Public Function GetPlanningInterneVisible(control As IRibbonControl) As Boolean
        Return _PlanningInterneVisible
    End Function

    ''' <summary>
    ''' Evaluated each time Office queries the control. The button is visible only when internal
    ''' planning is on and the first selected item is a task, so it stays hidden when nothing is
    ''' selected.
    ''' </summary>
    Public Function GetEditTaskVisible(control As IRibbonControl) As Boolean
        Dim res As Boolean = False
        If _PlanningInterneVisible Then
            Dim selection As Outlook.Selection = OutlookUtils.GetSelection(control)
            If selection IsNot Nothing AndAlso selection.Count > 0 Then
                res = OlTache.IsEurekaTache(selection(1))
            End If
        End If
        Return res
    End Function

    Private Function GetWindowHandle() As IWin32Window
        ' The Outlook process's main window becomes the owner of the dialogs, wrapped in
        ' WindowHandle to satisfy IWin32Window.
        Dim handle As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        ' Without a main window (Mono gives 0), the dialogs are shown without an owner.
        If handle = IntPtr.Zero Then Return Nothing
        Return New WindowHandle(handle)
    End Function

End Class
