<Global.System.ComponentModel.ToolboxItem(False)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActionForm
    Inherits Microsoft.Office.Tools.Outlook.FormRegionBase

    'Form overrides dispose to clean up component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblNomClient = New System.Windows.Forms.Label()
        Me.txtNomClient = New System.Windows.Forms.TextBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.lstboxType = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'lblNomClient
        '
        Me.lblNomClient.AutoSize = True
        Me.lblNomClient.Location = New System.Drawing.Point(6, 44)
        Me.lblNomClient.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.lblNomClient.Name = "lblNomClient"
        Me.lblNomClient.Size = New System.Drawing.Size(57, 13)
        Me.lblNomClient.TabIndex = 0
        Me.lblNomClient.Text = "Nom client"
        '
        'txtNomClient
        '
        Me.txtNomClient.BackColor = System.Drawing.SystemColors.Window
        Me.txtNomClient.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtNomClient.Location = New System.Drawing.Point(96, 41)
        Me.txtNomClient.Margin = New System.Windows.Forms.Padding(6)
        Me.txtNomClient.Name = "txtNomClient"
        Me.txtNomClient.ReadOnly = True
        Me.txtNomClient.Size = New System.Drawing.Size(179, 20)
        Me.txtNomClient.TabIndex = 1
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(6, 9)
        Me.lblType.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(31, 13)
        Me.lblType.TabIndex = 2
        Me.lblType.Text = "Type"
        '
        'lstboxType
        '
        Me.lstboxType.BackColor = System.Drawing.SystemColors.Window
        Me.lstboxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstboxType.FormattingEnabled = True
        Me.lstboxType.Location = New System.Drawing.Point(96, 6)
        Me.lstboxType.Margin = New System.Windows.Forms.Padding(6)
        Me.lstboxType.Name = "lstboxType"
        Me.lstboxType.Size = New System.Drawing.Size(179, 21)
        Me.lstboxType.TabIndex = 0
        '
        'ActionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.Controls.Add(Me.lstboxType)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.txtNomClient)
        Me.Controls.Add(Me.lblNomClient)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Name = "ActionForm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Size = New System.Drawing.Size(373, 71)
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub

    Friend WithEvents lblNomClient As Windows.Forms.Label
    Friend WithEvents txtNomClient As Windows.Forms.TextBox
    Friend WithEvents lblType As Windows.Forms.Label
    Public WithEvents lstboxType As Windows.Forms.ComboBox
End Class
