<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskPaneControl
  Inherits System.Windows.Forms.UserControl

  'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Requise par le Concepteur de composants Windows Form
  Private components As System.ComponentModel.IContainer

  'REMARQUE : la procédure suivante est requise par le Concepteur de composants Windows Form
  'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
  'Ne la modifiez pas à l'aide de l'éditeur de code.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.BtnEnregistrer = New System.Windows.Forms.Button()
    Me.btnVisualize = New System.Windows.Forms.Button()
    Me.treeViewInfos = New System.Windows.Forms.TreeView()
    Me.groupBoxInfos = New System.Windows.Forms.GroupBox()
    Me.groupBoxInfos.SuspendLayout()
    Me.SuspendLayout()
    '
    'BtnEnregistrer
    '
    Me.BtnEnregistrer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.BtnEnregistrer.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.BtnEnregistrer.Location = New System.Drawing.Point(4, 4)
    Me.BtnEnregistrer.Name = "BtnEnregistrer"
    Me.BtnEnregistrer.Size = New System.Drawing.Size(209, 23)
    Me.BtnEnregistrer.TabIndex = 0
    Me.BtnEnregistrer.Text = "Enregistrer"
    Me.BtnEnregistrer.UseVisualStyleBackColor = True
    '
    'btnVisualize
    '
    Me.btnVisualize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnVisualize.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.btnVisualize.Location = New System.Drawing.Point(4, 33)
    Me.btnVisualize.Name = "btnVisualize"
    Me.btnVisualize.Size = New System.Drawing.Size(209, 23)
    Me.btnVisualize.TabIndex = 1
    Me.btnVisualize.Text = "Visualiser"
    Me.btnVisualize.UseVisualStyleBackColor = True
    '
    'treeViewInfos
    '
    Me.treeViewInfos.Dock = System.Windows.Forms.DockStyle.Fill
    Me.treeViewInfos.Location = New System.Drawing.Point(3, 16)
    Me.treeViewInfos.Name = "treeViewInfos"
    Me.treeViewInfos.Size = New System.Drawing.Size(214, 579)
    Me.treeViewInfos.TabIndex = 2
    '
    'groupBoxInfos
    '
    Me.groupBoxInfos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.groupBoxInfos.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.groupBoxInfos.Controls.Add(Me.treeViewInfos)
    Me.groupBoxInfos.Location = New System.Drawing.Point(0, 88)
    Me.groupBoxInfos.MinimumSize = New System.Drawing.Size(220, 0)
    Me.groupBoxInfos.Name = "groupBoxInfos"
    Me.groupBoxInfos.Size = New System.Drawing.Size(220, 598)
    Me.groupBoxInfos.TabIndex = 3
    Me.groupBoxInfos.TabStop = False
    Me.groupBoxInfos.Text = "Informations"
    '
    'TaskPaneControl
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.Controls.Add(Me.groupBoxInfos)
    Me.Controls.Add(Me.btnVisualize)
    Me.Controls.Add(Me.BtnEnregistrer)
    Me.MinimumSize = New System.Drawing.Size(200, 0)
    Me.Name = "TaskPaneControl"
    Me.Size = New System.Drawing.Size(219, 689)
    Me.groupBoxInfos.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents BtnEnregistrer As Button
  Friend WithEvents btnVisualize As Button
  Friend WithEvents treeViewInfos As TreeView
  Friend WithEvents groupBoxInfos As GroupBox
End Class
