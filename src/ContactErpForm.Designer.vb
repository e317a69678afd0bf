<Global.System.ComponentModel.ToolboxItemAttribute(False)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContactErpForm
    Inherits Microsoft.Office.Tools.Outlook.FormRegionBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region "Windows Form Designer generated code "
    'Do Not modify or move this whole section if you use the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstView = New System.Windows.Forms.ListView()
        Me.Nom = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Adresse = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CodePostal = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Ville = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Telephone = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Encours = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.txtRechercher = New System.Windows.Forms.TextBox()
        Me.lblRechercher = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lstView
        '
        Me.lstView.Alignment = System.Windows.Forms.ListViewAlignment.SnapToGrid
        Me.lstView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstView.BackColor = System.Drawing.SystemColors.Window
        Me.lstView.CheckBoxes = True
        Me.lstView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Nom, Me.Adresse, Me.CodePostal, Me.Ville, Me.Telephone, Me.Encours})
        Me.lstView.LabelWrap = False
        Me.lstView.Location = New System.Drawing.Point(6, 38)
        Me.lstView.Margin = New System.Windows.Forms.Padding(6)
        Me.lstView.MultiSelect = False
        Me.lstView.Name = "lstView"
        Me.lstView.ShowGroups = False
        Me.lstView.Size = New System.Drawing.Size(594, 326)
        Me.lstView.TabIndex = 0
        Me.lstView.UseCompatibleStateImageBehavior = False
        Me.lstView.View = System.Windows.Forms.View.List
        '
        'Nom
        '
        Me.Nom.Text = "Nom"
        Me.Nom.Width = -2
        '
        'Adresse
        '
        Me.Adresse.Text = "Adresse"
        Me.Adresse.Width = -2
        '
        'CodePostal
        '
        Me.CodePostal.Text = "Code postal"
        Me.CodePostal.Width = -2
        '
        'Ville
        '
        Me.Ville.Text = "Ville"
        Me.Ville.Width = -2
        '
        'Telephone
        '
        Me.Telephone.Text = "Téléphone"
        Me.Telephone.Width = -2
        '
        'Encours
        '
        Me.Encours.Text = "Encours"
        Me.Encours.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtRechercher
        '
        Me.txtRechercher.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRechercher.Location = New System.Drawing.Point(304, 6)
        Me.txtRechercher.Margin = New System.Windows.Forms.Padding(6)
        Me.txtRechercher.Name = "txtRechercher"
        Me.txtRechercher.Size = New System.Drawing.Size(296, 20)
        Me.txtRechercher.TabIndex = 3
        '
        'lblRechercher
        '
        Me.lblRechercher.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRechercher.AutoSize = True
        Me.lblRechercher.Location = New System.Drawing.Point(232, 9)
        Me.lblRechercher.Name = "lblRechercher"
        Me.lblRechercher.Size = New System.Drawing.Size(63, 13)
        Me.lblRechercher.TabIndex = 2
        Me.lblRechercher.Text = "Rechercher"
        '
        'ContactErpForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.lblRechercher)
        Me.Controls.Add(Me.txtRechercher)
        Me.Controls.Add(Me.lstView)
        Me.Name = "ContactErpForm"
        Me.Size = New System.Drawing.Size(606, 370)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

    Friend WithEvents Nom As System.Windows.Forms.ColumnHeader
    Friend WithEvents Adresse As System.Windows.Forms.ColumnHeader
    Friend WithEvents CodePostal As System.Windows.Forms.ColumnHeader
    Friend WithEvents Ville As System.Windows.Forms.ColumnHeader
    Friend WithEvents Telephone As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtRechercher As System.Windows.Forms.TextBox
    Friend WithEvents lblRechercher As System.Windows.Forms.Label
    Friend WithEvents lstView As System.Windows.Forms.ListView
    Friend WithEvents Encours As System.Windows.Forms.ColumnHeader
End Class
