' An Outlook form region for appointment items that lists business contacts in a checkable list
' view and links the open appointment to one client. When shown, it reads the appointment's client
' number through OlAction, loads every contact from OutlookUtils and pre-checks each row whose
' OlClient number matches. Typing in the search box refilters the contacts and rebuilds the rows.
' Checking a row writes that contact's client number and RSSC into the appointment, and unchecking
' clears them. _ContactItems is kept in the same order as the rows, so a list view index picks a
' contact; the nested factory builds the manifest and hides the region when
' OlAction.IsEurekaAction rejects the appointment.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Partial Public Class ContactErpForm

    ''' <summary>
    ''' Called from ContactErpFormFactory.CreateFormRegion, which sets Factory after construction.
    ''' </summary>
    Public Sub New(ByVal formRegion As Microsoft.Office.Interop.Outlook.FormRegion)
        MyBase.New(Globals.Factory, formRegion)
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Called from the factory's constructor; ExactMessageClass True makes Outlook show the region
    ''' only for items whose message class exactly matches the factory's IPM.Appointment attribute.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Shared Sub InitializeManifest(ByVal manifest As Microsoft.Office.Tools.Outlook.FormRegionManifest, ByVal factory As Microsoft.Office.Tools.Outlook.Factory)
        manifest.ExactMessageClass = True
        manifest.FormRegionName = "Contact Eureka"
        manifest.Icons.Page = My.Resources.Resources.Boss
        manifest.Title = "Contact Erp"
    End Sub

#Region "Properites"

    ' This variable will contain all contacts
    Private _ContactItems() As Microsoft.Office.Interop.Outlook.ContactItem

#End Region
#Region "Functions"

    ''' <summary>
    ''' Copies the OutlookUtils enumeration into an array so rows can be matched to contacts by
    ''' index; each call reads the contacts afresh.
    ''' </summary>
    Private Function GetContacts() As Microsoft.Office.Interop.Outlook.ContactItem()

        Dim items As New List(Of Microsoft.Office.Interop.Outlook.ContactItem)
        For Each Item In OutlookUtils.GetContactItems
            items.Add(Item)
        Next
        Return items.ToArray

    End Function

    ''' <summary>
    ''' Case-insensitive substring match over five business fields, with the filter lowercased once;
    ''' for example "Par" becomes "par" and matches a contact whose city is "Paris", and an empty
    ''' filter matches every contact.
    ''' </summary>
    Private Function GetContacts(filter As String) As Microsoft.Office.Interop.Outlook.ContactItem()

        filter = filter.ToLower

        Dim items As New List(Of Microsoft.Office.Interop.Outlook.ContactItem)
        For Each Item In GetContacts()
            ' Concatenating with String.Empty turns a Nothing property into "" so ToLower does not
            ' throw on an empty field.
            Dim Name As String = (String.Empty & Item.FullName).ToLower
            Dim Address As String = (String.Empty & Item.BusinessAddressStreet).ToLower
            Dim City As String = (String.Empty & Item.BusinessAddressCity).ToLower
            Dim Pc As String = (String.Empty & Item.BusinessAddressPostalCode).ToLower
            Dim Tel As String = (String.Empty & Item.BusinessTelephoneNumber).ToLower
            If (Name.Contains(filter) Or Address.Contains(filter) Or City.Contains(filter) Or Pc.Contains(filter) Or Tel.Contains(filter)) Then
                items.Add(Item)
            End If
        Next
        Return items.ToArray

    End Function

    ''' <summary>
    ''' Columns are filled in the order name, street, postal code, city, telephone, encours, so
    ''' postal code comes before city; the encours value is read through OlClient.
    ''' </summary>
    Private Function CreateItem(contactItem As Microsoft.Office.Interop.Outlook.ContactItem) As ListViewItem

        Dim fullName As String = contactItem.FullName
        Dim address As String = contactItem.BusinessAddressStreet
        Dim city As String = contactItem.BusinessAddressCity
        Dim pc As String = contactItem.BusinessAddressPostalCode
        Dim tel As String = contactItem.BusinessTelephoneNumber
        Dim encoursClient As String = New OlClient(contactItem).Encours
        Return New System.Windows.Forms.ListViewItem(New String() {fullName, address, pc, city, tel, encoursClient})

    End Function

#End Region
#Region "Event Handlers"

    Private Sub ContactSelection_FormRegionShowing(sender As Object, e As System.EventArgs) Handles Me.FormRegionShowing

        ' Details view shows the columns, and single selection with full-row select lets a click
        ' pick one whole contact.
        lstView.View = View.Details
        lstView.FullRowSelect = True
        lstView.MultiSelect = False

        Dim numClient As String
        ' The region is registered for IPM.Appointment, so the item in the active inspector is
        ' taken as an appointment.
        Dim appItem As Outlook.AppointmentItem = Globals.EurekaAddIn.Application.ActiveInspector.CurrentItem
        Dim ola As New OlAction(appItem)

        numClient = ola.NumClient

        ' Store the contacts in the member item variable
        _ContactItems = GetContacts()

        ' Rows are appended in enumeration order, one per contact.
        For Each Item In GetContacts()

            Dim item2 As ListViewItem = CreateItem(Item)
            Dim ol As New OlClient(Item)
            ' Pre-checks the row whose client number equals the one already stored on the
            ' appointment.
            If numClient = ol.NumClient Then
                item2.Checked = True
            End If
            lstView.Items.Add(item2)

        Next

        ResizeColumns()

    End Sub

    Private Sub ContactSelection_FormRegionClosed(sender As Object, e As System.EventArgs) Handles Me.FormRegionClosed


    End Sub

    Private Sub txtRechercher_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtRechercher.TextChanged

        ' Clearing the rows before reloading keeps each row index in step with _ContactItems.
        lstView.Items.Clear()

        ' Save the current list of contacts in the member item variable
        _ContactItems = GetContacts(txtRechercher.Text)

        For Each Item In _ContactItems

            Dim item2 As ListViewItem = CreateItem(Item)
            lstView.Items.Add(item2)

        Next

    End Sub

    Private Sub ResizeColumns()

        ' Subtracts the margins and a fixed 20-pixel scrollbar allowance, then splits the rest
        ' evenly; for example, a width of 640 with margins 3 and 3 and 6 columns gives (640 - 6 -
        ' 20) / 6 = 102.33, which CInt turns into 102.
        Dim scrollBarWidth As Integer = 20
        Dim columnWidth As Integer = CInt((lstView.Width - (lstView.Margin.Left + lstView.Margin.Right) - scrollBarWidth) / lstView.Columns.Count)

        For Each col As ColumnHeader In lstView.Columns
            col.Width = columnWidth
        Next

    End Sub

    ''' <summary>
    ''' Recomputes the widths on every resize so the columns keep filling the list.
    ''' </summary>
    Private Sub ContactErp_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged

        ResizeColumns()

    End Sub

    ''' <summary>
    ''' ItemCheck fires before the state changes, so the new state comes from e.NewValue; unchecking
    ''' every other checked row keeps a single client linked.
    ''' </summary>
    Private Sub lstView_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles lstView.ItemCheck

        Dim appItem As Outlook.AppointmentItem = Globals.EurekaAddIn.Application.ActiveInspector.CurrentItem
        For Each lvItem As ListViewItem In lstView.Items
            If lvItem.Checked AndAlso e.Index <> lvItem.Index Then
                lvItem.Checked = False
            End If
        Next

        ' Changes the appointment only when an item is open.
        If Not appItem Is Nothing Then

            Dim ola As New OlAction(appItem)

            If e.NewValue = CheckState.Checked Then
                ' e.Index is the row index, which maps to the contact at the same position in
                ' _ContactItems.
                Dim con As Outlook.ContactItem = _ContactItems(e.Index)
                Dim olc As New OlClient(con)
                ola.NumClient = olc.NumClient
                ola.NomClient = olc.RSSC
            Else
                ' Unchecking clears both the number and the name, leaving the appointment with no
                ' client.
                ola.NumClient = String.Empty
                ola.NomClient = String.Empty
            End If

            GetContacts(txtRechercher.Text)

        End If

    End Sub

#End Region

    ''' <summary>
    ''' The attributes register the region for appointment items under the given region name.
    ''' </summary>
    <Microsoft.Office.Tools.Outlook.FormRegionMessageClass("IPM.Appointment")>
    <Microsoft.Office.Tools.Outlook.FormRegionName("OutlookAddInEureka.ContactSelection")>
    Public Class ContactErpFormFactory
        Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory

        ''' <summary>
        ''' Raised from IsDisplayedForItem; the handler at the end of this class may cancel it.
        ''' </summary>
        Public Event FormRegionInitializing As Microsoft.Office.Tools.Outlook.FormRegionInitializingEventHandler Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.FormRegionInitializing

        Private _Manifest As Microsoft.Office.Tools.Outlook.FormRegionManifest

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' The manifest is built once for each factory and filled by
            ' ContactErpForm.InitializeManifest.
            Me._Manifest = Globals.Factory.CreateFormRegionManifest()
            ContactErpForm.InitializeManifest(Me._Manifest, Globals.Factory)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public ReadOnly Property Manifest() As Microsoft.Office.Tools.Outlook.FormRegionManifest Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.Manifest
            Get
                Return Me._Manifest
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Function CreateFormRegion(formRegion As Microsoft.Office.Interop.Outlook.FormRegion) As Microsoft.Office.Tools.Outlook.IFormRegion Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.CreateFormRegion
            Dim form = New ContactErpForm(formRegion)
            form.Factory = Me
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Function GetFormRegionStorage(outlookItem As Object, formRegionMode As Microsoft.Office.Interop.Outlook.OlFormRegionMode, formRegionSize As Microsoft.Office.Interop.Outlook.OlFormRegionSize) As Byte() Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.GetFormRegionStorage
            ' Storage is never supplied, because Kind reports a Windows Forms region.
            Throw New System.NotSupportedException()
        End Function

        ''' <summary>
        ''' Builds the event arguments with Cancel False, raises FormRegionInitializing, and shows
        ''' the region unless a handler sets Cancel.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Function IsDisplayedForItem(outlookItem As Object, formRegionMode As Microsoft.Office.Interop.Outlook.OlFormRegionMode, formRegionSize As Microsoft.Office.Interop.Outlook.OlFormRegionSize) As Boolean Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.IsDisplayedForItem
            Dim cancel As Boolean = False
            Dim ea As Microsoft.Office.Tools.Outlook.FormRegionInitializingEventArgs = Globals.Factory.CreateFormRegionInitializingEventArgs(outlookItem, formRegionMode, formRegionSize, cancel)
            ea.Cancel = cancel
            RaiseEvent FormRegionInitializing(Me, ea)
            Return Not ea.Cancel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public ReadOnly Property Kind() As Microsoft.Office.Tools.Outlook.FormRegionKindConstants Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.Kind
            Get
                Return Microsoft.Office.Tools.Outlook.FormRegionKindConstants.WindowsForms
            End Get
        End Property

        Private Sub ContactErpFormFactory_FormRegionInitializing(sender As Object, e As Microsoft.Office.Tools.Outlook.FormRegionInitializingEventArgs) Handles Me.FormRegionInitializing
            ' TryCast yields Nothing for an item that is not an appointment, and that Nothing is
            ' passed to IsEurekaAction as is.
            If (Not OlAction.IsEurekaAction(TryCast(e.OutlookItem, Outlook.AppointmentItem))) Then
                e.Cancel = True
            End If
        End Sub
    End Class

End Class
