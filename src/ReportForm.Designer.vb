<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ReportForm
    Inherits Microsoft.Office.Tools.Outlook.FormRegionBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents txtRichBox As System.Windows.Forms.RichTextBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents txtNomClient As System.Windows.Forms.TextBox
    Friend WithEvents lblNomClient As System.Windows.Forms.Label
    Friend WithEvents txtType As System.Windows.Forms.TextBox
    Friend WithEvents txtObject As System.Windows.Forms.TextBox
    Friend WithEvents lblObject As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtRichBox = New System.Windows.Forms.RichTextBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.txtNomClient = New System.Windows.Forms.TextBox()
        Me.lblNomClient = New System.Windows.Forms.Label()
        Me.txtType = New System.Windows.Forms.TextBox()
        Me.txtObject = New System.Windows.Forms.TextBox()
        Me.lblObject = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtRichBox
        '
        Me.txtRichBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRichBox.Location = New System.Drawing.Point(6, 102)
        Me.txtRichBox.Margin = New System.Windows.Forms.Padding(6)
        Me.txtRichBox.Name = "txtRichBox"
        Me.txtRichBox.Size = New System.Drawing.Size(507, 146)
        Me.txtRichBox.TabIndex = 3
        Me.txtRichBox.Text = ""
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(6, 40)
        Me.lblType.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(31, 13)
        Me.lblType.TabIndex = 6
        Me.lblType.Text = "Type"
        '
        'txtNomClient
        '
        Me.txtNomClient.BackColor = System.Drawing.SystemColors.Window
        Me.txtNomClient.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtNomClient.Location = New System.Drawing.Point(96, 70)
        Me.txtNomClient.Margin = New System.Windows.Forms.Padding(6)
        Me.txtNomClient.Name = "txtNomClient"
        Me.txtNomClient.ReadOnly = True
        Me.txtNomClient.Size = New System.Drawing.Size(179, 20)
        Me.txtNomClient.TabIndex = 2
        '
        'lblNomClient
        '
        Me.lblNomClient.AutoSize = True
        Me.lblNomClient.Location = New System.Drawing.Point(6, 73)
        Me.lblNomClient.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.lblNomClient.Name = "lblNomClient"
        Me.lblNomClient.Size = New System.Drawing.Size(57, 13)
        Me.lblNomClient.TabIndex = 4
        Me.lblNomClient.Text = "Nom client"
        '
        'txtType
        '
        Me.txtType.BackColor = System.Drawing.SystemColors.Window
        Me.txtType.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtType.Location = New System.Drawing.Point(96, 38)
        Me.txtType.Margin = New System.Windows.Forms.Padding(6)
        Me.txtType.Name = "txtType"
        Me.txtType.ReadOnly = True
        Me.txtType.Size = New System.Drawing.Size(179, 20)
        Me.txtType.TabIndex = 1
        '
        'txtObject
        '
        Me.txtObject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtObject.BackColor = System.Drawing.SystemColors.Window
        Me.txtObject.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtObject.Location = New System.Drawing.Point(96, 6)
        Me.txtObject.Margin = New System.Windows.Forms.Padding(6)
        Me.txtObject.Name = "txtObject"
        Me.txtObject.ReadOnly = True
        Me.txtObject.Size = New System.Drawing.Size(417, 20)
        Me.txtObject.TabIndex = 0
        '
        'lblObject
        '
        Me.lblObject.AutoSize = True
        Me.lblObject.Location = New System.Drawing.Point(6, 9)
        Me.lblObject.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.lblObject.Name = "lblObject"
        Me.lblObject.Size = New System.Drawing.Size(32, 13)
        Me.lblObject.TabIndex = 10
        Me.lblObject.Text = "Objet"
        '
        'ReportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtObject)
        Me.Controls.Add(Me.lblObject)
        Me.Controls.Add(Me.txtType)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.txtNomClient)
        Me.Controls.Add(Me.lblNomClient)
        Me.Controls.Add(Me.txtRichBox)
        Me.Name = "ReportForm"
        Me.Size = New System.Drawing.Size(519, 254)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Shared Sub InitializeManifest(ByVal manifest As Microsoft.Office.Tools.Outlook.FormRegionManifest, ByVal factory As Microsoft.Office.Tools.Outlook.Factory)
        Manifest.DisplayAfter = "OutlookAddInEureka.CompteRenduForm"
        Manifest.ExactMessageClass = True
        Manifest.FormRegionName = "Compte rendu"
        Manifest.LoadLegacyForm = True

    End Sub

    Partial Public Class CompteRenduFormFactory
        Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory

        Public Event FormRegionInitializing As Microsoft.Office.Tools.Outlook.FormRegionInitializingEventHandler Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.FormRegionInitializing

        Private _Manifest As Microsoft.Office.Tools.Outlook.FormRegionManifest

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            Me._Manifest = Globals.Factory.CreateFormRegionManifest()
            ReportForm.InitializeManifest(Me._Manifest, Globals.Factory)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public ReadOnly Property Manifest() As Microsoft.Office.Tools.Outlook.FormRegionManifest Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.Manifest
            Get
                Return Me._Manifest
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Function CreateFormRegion(ByVal formRegion As Microsoft.Office.Interop.Outlook.FormRegion) As Microsoft.Office.Tools.Outlook.IFormRegion Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.CreateFormRegion
            Dim form As New ReportForm(formRegion)
            form.Factory = Me
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Function GetFormRegionStorage(ByVal outlookItem As Object, ByVal formRegionMode As Microsoft.Office.Interop.Outlook.OlFormRegionMode, ByVal formRegionSize As Microsoft.Office.Interop.Outlook.OlFormRegionSize) As Byte() Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.GetFormRegionStorage
            Throw New System.NotSupportedException()
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Function IsDisplayedForItem(ByVal outlookItem As Object, ByVal formRegionMode As Microsoft.Office.Interop.Outlook.OlFormRegionMode, ByVal formRegionSize As Microsoft.Office.Interop.Outlook.OlFormRegionSize) As Boolean Implements Microsoft.Office.Tools.Outlook.IFormRegionFactory.IsDisplayedForItem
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

    End Class

End Class
