Imports Microsoft.Office.Tools.Outlook
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.Windows.Forms
Imports OutlookAddIn.Globals

<System.ComponentModel.ToolboxItem(False)>
Partial Public Class ReportForm


    Public Sub New(ByVal formRegion As Outlook.FormRegion)
        MyBase.New(Globals.Factory, formRegion)
        InitializeComponent()

        AddHandler Me.FormRegionClosed, AddressOf CompteRenduForm_FormRegionClosed
    End Sub

    Private _AppointmentItem As Outlook.AppointmentItem = Nothing
    Private _ReportText As String = String.Empty

#Region "Form Region Factory"
    <Microsoft.Office.Tools.Outlook.FormRegionMessageClass(Microsoft.Office.Tools.Outlook.FormRegionMessageClassAttribute.AppointmentItem)>
    <Microsoft.Office.Tools.Outlook.FormRegionName("OutlookAddInEureka.CompteRenduForm")>
    Partial Public Class CompteRenduFormFactory

        ' Occurs before the form region is initialized.
        ' To prevent the form region from appearing, set e.Cancel to true.
        ' Use e.OutlookItem to get a reference to the current Outlook item.
        Private Sub CompteRenduFormFactory_FormRegionInitializing(ByVal sender As Object, ByVal e As Microsoft.Office.Tools.Outlook.FormRegionInitializingEventArgs) Handles Me.FormRegionInitializing

            ' TryCast gives Nothing instead of throwing when the item is not an appointment,
            ' so the check below also receives non-appointment items as Nothing.
            Dim olItem As Outlook.AppointmentItem = TryCast(e.OutlookItem, Outlook.AppointmentItem)
            If Not OlAction.IsEurekaAction(olItem) Then
                ' Cancelling makes IsDisplayedForItem return False, so Outlook never shows the
                ' panel for this item.
                e.Cancel = True 'not show what is not Eureka Action
            End If

        End Sub

    End Class
#End Region

    ' Occurs before the form region is displayed.
    ' Use this.OutlookItem to get a reference to the current Outlook item.
    ' Use this.OutlookFormRegion to get a reference to the form region. 
    Private Sub CompteRenduForm_FormRegionShowing(sender As Object, e As EventArgs) Handles Me.FormRegionShowing
        ' Fills the panel before it is first displayed; the Paint handler calls Init again.
        Init()
    End Sub

    ''' <summary>
    ''' Takes the appointment once and fills the report box the first time only, so that typing is
    ''' kept; subject, type and client are shown again on every call, as they may change meanwhile.
    ''' </summary>
    Private Sub Init()
        If _AppointmentItem Is Nothing Then
            _AppointmentItem = TryCast(Me.OutlookItem, Outlook.AppointmentItem)
            txtRichBox.Text = New OlCompteRendu(_AppointmentItem).Texte
            AddHandler _AppointmentItem.Write, AddressOf ItemEvents_Write
        End If

        Dim action As New OlAction(_AppointmentItem)
        Dim codeAction As String = action.CodeAction
        Dim code As ActionCode = If(CachedDataManager.GetInstance().ActionsCodes, New ActionCode() {}).FirstOrDefault(Function(c) c.Code = codeAction)
        txtObject.Text = _AppointmentItem.Subject
        txtType.Text = If(code Is Nothing, String.Empty, code.Libelle)
        txtNomClient.Text = action.NomClient
    End Sub

    Private Sub CompteRenduForm_FormRegionClosed(sender As Object, e As EventArgs)
        If _AppointmentItem IsNot Nothing Then
            RemoveHandler _AppointmentItem.Write, AddressOf ItemEvents_Write
        End If
    End Sub

    'try to save report for each modification => too complex
    Private Sub ItemEvents_Write(ByRef Cancel As Boolean)
        Dim co As New OlCompteRendu(_AppointmentItem) With {.Texte = _ReportText}
    End Sub

    Private Sub txtRichBox_TextChanged(sender As Object, e As EventArgs) Handles txtRichBox.TextChanged
        _ReportText = txtRichBox.Text
    End Sub

    Private Sub ReportForm_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' Init runs on every repaint, so it has to stay cheap and give the same result when
        ' repeated.
        Init()

    End Sub

End Class
