' Shows an adjoining region on appointment items that OlAction accepts, where the user picks an
' action code and sees the client name. The nested factory builds the manifest, decides for each
' item whether the region appears, and creates the form. On showing, the form fills the list box
' from a copy of the cached codes and hooks the item's Write event. Closing the region unhooks it.
' A selection change writes the matching code to the appointment. A save is cancelled and replaced
' by a move plus an unsynchronized flag.
Imports Microsoft.Office.Tools.Outlook
Imports Microsoft.Office.Interop.Outlook


Partial Class ActionForm

    Dim _ShowReportForm As Boolean = False

    ''' <summary>
    ''' A copy of the cached codes whose indexes match the list box items one to one.
    ''' </summary>
    Dim _ActionCodes As List(Of ActionCode) = Nothing

    ''' <summary>
    ''' Set when the region is shown, and reassigned to the moved item on each save.
    ''' </summary>
    Dim _AppointmentItem As AppointmentItem = Nothing

    Public Sub New(formRegion As Microsoft.Office.Interop.Outlook.FormRegion)
        MyBase.New(Globals.Factory, formRegion)

        InitializeComponent()
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Shared Sub InitializeManifest(ByVal manifest As Global.Microsoft.Office.Tools.Outlook.FormRegionManifest, ByVal factory As Global.Microsoft.Office.Tools.Outlook.Factory)
		' With ExactMessageClass set, the region matches only items whose message class is exactly
		' IPM.Appointment, not classes derived from it.
		manifest.ExactMessageClass = true
		manifest.FormRegionName = "Informations"
		manifest.FormRegionType = Global.Microsoft.Office.Tools.Outlook.FormRegionType.Adjoining
End Sub

#Region "Méthodes Privées"


    ''' <summary>
    ''' Scans every contact, wrapping each in OlClient, and returns the RSSC of the first one whose
    ''' NumClient equals numClient. Returns an empty string when nothing matches or there are no
    ''' contacts.
    ''' </summary>
    Private Function GetNomClient(ByVal numClient As String) As String

        For Each itm As Microsoft.Office.Interop.Outlook.ContactItem In OutlookUtils.GetContactItems()
            Dim cli As New OlClient(itm)
            If cli.NumClient = numClient Then
                Return cli.RSSC
            End If
        Next

        Return String.Empty

    End Function

    Private Sub ItemEvents_Write(ByRef Cancel As Boolean)

        'On évite ici que la marche ne fasse la sauvegarde
        'Elle sera faite lors de la synchro dans outlook
        Cancel = True

        'Déplacer le rendez-vous dans le dossier approprié
        Try
            ' Move returns the item as it sits in the target folder, so the field now points at
            ' that copy. If the move throws, the empty Catch keeps the previous item and still
            ' flags it below.
            _AppointmentItem = _AppointmentItem.Move(OutlookUtils.GetAppointementFolder(OlFolders.AppointmentFolder))
        Catch
        End Try

        Dim action As OlAction = New OlAction(_AppointmentItem)
        action.EstSynchronisee = False


    End Sub

    ''' <summary>
    ''' Lists the cached action codes by label, in the order of _ActionCodes, and selects the
    ''' appointment's current code.
    ''' </summary>
    Private Sub ActionForm_FormRegionShowing(sender As Object, e As EventArgs) Handles Me.FormRegionShowing

        _AppointmentItem = TryCast(Me.OutlookItem, AppointmentItem)
        ' A Nothing cache gives an empty list rather than an exception. Copying keeps the indexes
        ' fixed if the cache is replaced later.
        _ActionCodes = New List(Of ActionCode)(If(CachedDataManager.GetInstance().ActionsCodes, New ActionCode() {}))
        lstboxType.Items.AddRange(_ActionCodes.Select(Function(c) CObj(c.Libelle)).ToArray())

        Dim currentCode As String = New OlAction(_AppointmentItem).CodeAction
        ' FindIndex gives -1 when no cached code equals the appointment's code, which leaves
        ' nothing selected. For codes A, B, C and current code B, index 1 is selected.
        lstboxType.SelectedIndex = _ActionCodes.FindIndex(Function(c) c.Code = currentCode)

        ' This is hooked only after the list is filled. It is paired with the RemoveHandler in
        ' FormRegionClosed so that a closed region stops cancelling saves.
        AddHandler _AppointmentItem.Write, AddressOf ItemEvents_Write

    End Sub

    Private Sub ActionForm_FormRegionClosed(sender As Object, e As EventArgs) Handles Me.FormRegionClosed

        RemoveHandler _AppointmentItem.Write, AddressOf ItemEvents_Write

    End Sub

    Private Sub lstboxType_SelectedValueChanged(sender As Object, e As EventArgs) Handles lstboxType.SelectedValueChanged

        Dim CodeIndex As Integer = lstboxType.SelectedIndex

        Dim action As OlAction = New OlAction(_AppointmentItem)

        ' The list index is used directly on _ActionCodes, which relies on both being built in the
        ' same order.
        action.CodeAction = _ActionCodes(CodeIndex).Code

    End Sub

    Private Sub Informations_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint

        ' Rebuilt on every repaint, so the box shows the client name currently stored on the
        ' appointment.
        Dim action As OlAction = New OlAction(_AppointmentItem)

        txtNomClient.Text = action.NomClient

    End Sub

#End Region

    <Microsoft.Office.Tools.Outlook.FormRegionMessageClass("IPM.Appointment")> _
    <Microsoft.Office.Tools.Outlook.FormRegionName("OutlookAddInEureka.ActionForm")> _
    Public Class ActionFormFactory
        Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory

        Public Event FormRegionInitializing As Microsoft.Office.Tools.Outlook.FormRegionInitializingEventHandler Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.FormRegionInitializing

        Private _Manifest As Microsoft.Office.Tools.Outlook.FormRegionManifest

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            ' Built once per factory instance and filled by ActionForm.InitializeManifest.
            Me._Manifest = Globals.Factory.CreateFormRegionManifest()
            ActionForm.InitializeManifest(Me._Manifest, Globals.Factory)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public ReadOnly Property Manifest() As Microsoft.Office.Tools.Outlook.FormRegionManifest Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.Manifest
            Get
                Return Me._Manifest
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Function CreateFormRegion(ByVal formRegion As Microsoft.Office.Interop.Outlook.FormRegion) As Microsoft.Office.Tools.Outlook.IFormRegion Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.CreateFormRegion
            Dim form As ActionForm = New ActionForm(formRegion)
            form.Factory = Me
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Function GetFormRegionStorage(ByVal outlookItem As Object, ByVal formRegionMode As Microsoft.Office.Interop.Outlook.OlFormRegionMode, ByVal formRegionSize As Microsoft.Office.Interop.Outlook.OlFormRegionSize) As Byte() Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.GetFormRegionStorage
            Throw New System.NotSupportedException()
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Function IsDisplayedForItem(ByVal outlookItem As Object, ByVal formRegionMode As Microsoft.Office.Interop.Outlook.OlFormRegionMode, ByVal formRegionSize As Microsoft.Office.Interop.Outlook.OlFormRegionSize) As Boolean Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.IsDisplayedForItem
            ' Cancel starts False, so the region shows unless a FormRegionInitializing handler
            ' sets it. Here ActionFormFactory_FormRegionInitializing does so for items that are
            ' not Eureka actions.
            Dim cancelArgs As Microsoft.Office.Tools.Outlook.FormRegionInitializingEventArgs = Globals.Factory.CreateFormRegionInitializingEventArgs(outlookItem, formRegionMode, formRegionSize, False)
            cancelArgs.Cancel = False
            RaiseEvent FormRegionInitializing(Me, cancelArgs)
            Return Not cancelArgs.Cancel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public ReadOnly Property Kind() As Microsoft.Office.Tools.Outlook.FormRegionKindConstants Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.Kind
            Get
                Return Microsoft.Office.Tools.Outlook.FormRegionKindConstants.WindowsForms
            End Get
        End Property

        Private Sub ActionFormFactory_FormRegionInitializing(sender As Object, e As Microsoft.Office.Tools.Outlook.FormRegionInitializingEventArgs) Handles Me.FormRegionInitializing

            ' TryCast yields Nothing for items that are not appointments, and that Nothing is
            ' passed to IsEurekaAction as it is.
            If Not OlAction.IsEurekaAction(TryCast(e.OutlookItem, AppointmentItem)) Then
                e.Cancel = True
            End If

        End Sub

    End Class

End Class
