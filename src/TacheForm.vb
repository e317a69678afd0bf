' Outlook form region that replaces the default page for appointments whose message class is
' IPM.Appointment.Eureka and shows their details in text boxes. When the region is about to show,
' the appointment's start and end are formatted into date and time boxes, and the remaining boxes
' are filled from an OlTache built over the same item. The nested factory builds the manifest once
' in its constructor and returns that same instance. It creates a new TacheForm for each region
' Outlook requests and links it back to itself. Before display, it raises FormRegionInitializing
' so subscribers can cancel the region.
Partial Public Class TacheForm
    Inherits Microsoft.Office.Tools.Outlook.FormRegionBase

    ''' <summary>
    ''' Passes the shared factory and the interop region to the base, then creates the controls,
    ''' which must exist before FormRegionShowing writes into them.
    ''' </summary>
    Public Sub New(formRegion As Microsoft.Office.Interop.Outlook.FormRegion)
        MyBase.New(Globals.Factory, formRegion)
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Attached appointment, assigned in FormRegionShowing and Nothing until that event runs.
    ''' </summary>
    Private _AppointmentItem As Microsoft.Office.Interop.Outlook.AppointmentItem = Nothing

    ''' <summary>
    ''' Called only from the factory constructor. ExactMessageClass means only items of exactly the
    ''' registered class get the region, not classes derived from it, and Replacement swaps out the
    ''' item's default page.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Shared Sub InitializeManifest(ByVal manifest As Microsoft.Office.Tools.Outlook.FormRegionManifest, ByVal factory As Microsoft.Office.Tools.Outlook.Factory)
        manifest.[ExactMessageClass] = True
        manifest.[FormRegionName] = "Tâche"
        manifest.[FormRegionType] = Microsoft.Office.Tools.Outlook.FormRegionType.Replacement
        manifest.[Title] = "Tâche"
    End Sub

    Private Sub TacheForm_FormRegionShowing(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.FormRegionShowing
        ' Gets the AppointmentItem that the form region instance is attached to.
        _AppointmentItem = TryCast(Me.OutlookItem, Microsoft.Office.Interop.Outlook.AppointmentItem)

        ' Pull fields from OlTache into the form region controls.

        Dim tache As New OlTache(_AppointmentItem)
        ' The "d" and "t" patterns are the current culture's short date and short time, so the
        ' same start shows differently per locale and drops seconds.
        txtDateDebut.Text = _AppointmentItem.Start.ToString("d")
        txtHeureDebut.Text = _AppointmentItem.Start.ToString("t")
        txtDateFin.Text = _AppointmentItem.End.ToString("d")
        txtHeureFin.Text = _AppointmentItem.End.ToString("t")
        ' These values come from OlTache, built above over the same appointment, so they describe
        ' the item shown.
        txtMatricule.Text = tache.Matricule
        txtNumeroOperation.Text = tache.NumeroOperation
        txtOperation.Text = tache.Operation
        txtAffaire.Text = tache.Affaire
        txtTache.Text = tache.Libelle
        txtClient.Text = tache.Client
        txtAFacturer.Text = tache.AFacturer
        txtSujet.Text = tache.Commentaire

    End Sub

    ' Occurs when the form region is closed.
    ' Use the Close event to save any values and clean up resources.
    Private Sub TacheForm_FormRegionClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.FormRegionClosed


    End Sub

    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' The message class here, together with ExactMessageClass in the manifest, decides which items
    ''' Outlook offers to this factory.
    ''' </summary>
    <Microsoft.Office.Tools.Outlook.FormRegionMessageClass("IPM.Appointment.Eureka")>
    <Microsoft.Office.Tools.Outlook.FormRegionName("PriraVo.OutlookAddIn.TacheForm")>
    Public Class TacheFormFactory
        Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory

        Public Event FormRegionInitializing As Global.Microsoft.Office.Tools.Outlook.FormRegionInitializingEventHandler Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.FormRegionInitializing

        Private _Manifest As Microsoft.Office.Tools.Outlook.FormRegionManifest

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            ' The manifest is created and filled once per factory, so every region from this
            ' factory shares these settings.
            Me._Manifest = Globals.Factory.CreateFormRegionManifest
            TacheForm.InitializeManifest(Me._Manifest, Globals.Factory)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public ReadOnly Property Manifest As Microsoft.Office.Tools.Outlook.FormRegionManifest Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.Manifest
            Get
                Return Me._Manifest
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Function CreateFormRegion(ByVal formRegion As Microsoft.Office.Interop.Outlook.FormRegion) As Microsoft.Office.Tools.Outlook.IFormRegion Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.CreateFormRegion
            ' Each call gives a fresh form instance, and setting Factory ties it back to the
            ' factory that produced it.
            Dim form As TacheForm = New TacheForm(formRegion)
            form.Factory = Me
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Function GetFormRegionStorage(ByVal outlookItem As Object, ByVal formRegionMode As Microsoft.Office.Interop.Outlook.OlFormRegionMode, ByVal formRegionSize As Microsoft.Office.Interop.Outlook.OlFormRegionSize) As Byte() Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.GetFormRegionStorage
            Throw New System.NotSupportedException
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Function IsDisplayedForItem(ByVal outlookItem As Object, ByVal formRegionMode As Microsoft.Office.Interop.Outlook.OlFormRegionMode, ByVal formRegionSize As Microsoft.Office.Interop.Outlook.OlFormRegionSize) As Boolean Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.IsDisplayedForItem
            ' Cancel starts False, and the region is displayed unless a subscriber sets it to
            ' True. The handler in this class leaves it unchanged.
            Dim cancelArgs As Microsoft.Office.Tools.Outlook.FormRegionInitializingEventArgs = Globals.Factory.CreateFormRegionInitializingEventArgs(outlookItem, formRegionMode, formRegionSize, False)
            cancelArgs.Cancel = False
            RaiseEvent FormRegionInitializing(Me, cancelArgs)
            Return Not (cancelArgs.Cancel)
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public ReadOnly Property Kind As Microsoft.Office.Tools.Outlook.FormRegionKindConstants Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.Kind
            Get
                ' Tells the runtime the region is built from Windows Forms controls.
                Return Microsoft.Office.Tools.Outlook.FormRegionKindConstants.WindowsForms
            End Get
        End Property

        Private Sub TacheFormFactory_FormRegionInitializing(ByVal sender As Object, ByVal e As Microsoft.Office.Tools.Outlook.FormRegionInitializingEventArgs) Handles Me.FormRegionInitializing

        End Sub
    End Class

End Class
