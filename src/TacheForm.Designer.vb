<System.ComponentModel.ToolboxItem(False)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TacheForm
    Inherits Microsoft.Office.Tools.Outlook.FormRegionBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblClient As Windows.Forms.Label
    Friend WithEvents ComboBox1 As Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As Windows.Forms.ComboBox
    Friend WithEvents lblAffaire As Windows.Forms.Label
    Friend WithEvents ComboBox3 As Windows.Forms.ComboBox
    Friend WithEvents lblTache As Windows.Forms.Label
    Friend WithEvents ComboBox4 As Windows.Forms.ComboBox
    Friend WithEvents lblOP As Windows.Forms.Label
    Friend WithEvents ComboBox5 As Windows.Forms.ComboBox
    Friend WithEvents lblDebut As Windows.Forms.Label
    Friend WithEvents lblFin As Windows.Forms.Label
    Friend WithEvents ComboBox10 As Windows.Forms.ComboBox
    Friend WithEvents ComboBox11 As Windows.Forms.ComboBox
    Friend WithEvents ComboBox12 As Windows.Forms.ComboBox
    Friend WithEvents chkLieu As Windows.Forms.CheckBox
    Friend WithEvents lblSujet As Windows.Forms.Label
    Friend WithEvents lblQui As Windows.Forms.Label
    Friend WithEvents DateTimePicker1 As Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker2 As Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker3 As Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker4 As Windows.Forms.DateTimePicker
    Friend WithEvents Panel1 As Windows.Forms.Panel
    Friend WithEvents txtHeureFin As Windows.Forms.TextBox
    Friend WithEvents txtHeureDebut As Windows.Forms.TextBox
    Friend WithEvents txtDateFin As Windows.Forms.TextBox
    Friend WithEvents txtDateDebut As Windows.Forms.TextBox
    Friend WithEvents txtMatricule As Windows.Forms.TextBox
    Friend WithEvents txtAFacturer As Windows.Forms.TextBox
    Friend WithEvents txtAFaire As Windows.Forms.TextBox
    Friend WithEvents txtSujet As Windows.Forms.TextBox
    Friend WithEvents txtOperation As Windows.Forms.TextBox
    Friend WithEvents txtTache As Windows.Forms.TextBox
    Friend WithEvents txtAffaire As Windows.Forms.TextBox
    Friend WithEvents txtClient As Windows.Forms.TextBox
    Friend WithEvents txtTexte As Windows.Forms.TextBox
    Friend WithEvents txtNumeroOperation As Windows.Forms.TextBox


    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblClient = New Windows.Forms.Label()
        Me.lblAffaire = New Windows.Forms.Label()
        Me.lblTache = New Windows.Forms.Label()
        Me.lblOP = New Windows.Forms.Label()
        Me.lblDebut = New Windows.Forms.Label()
        Me.lblFin = New Windows.Forms.Label()
        Me.chkLieu = New Windows.Forms.CheckBox()
        Me.lblSujet = New Windows.Forms.Label()
        Me.lblQui = New Windows.Forms.Label()
        Me.Panel1 = New Windows.Forms.Panel()
        Me.txtNumeroOperation = New Windows.Forms.TextBox()
        Me.txtHeureFin = New Windows.Forms.TextBox()
        Me.txtHeureDebut = New Windows.Forms.TextBox()
        Me.txtDateFin = New Windows.Forms.TextBox()
        Me.txtDateDebut = New Windows.Forms.TextBox()
        Me.txtMatricule = New Windows.Forms.TextBox()
        Me.txtAFacturer = New Windows.Forms.TextBox()
        Me.txtAFaire = New Windows.Forms.TextBox()
        Me.txtSujet = New Windows.Forms.TextBox()
        Me.txtOperation = New Windows.Forms.TextBox()
        Me.txtTache = New Windows.Forms.TextBox()
        Me.txtAffaire = New Windows.Forms.TextBox()
        Me.txtClient = New Windows.Forms.TextBox()
        Me.txtTexte = New Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblClient
        '
        Me.lblClient.AutoSize = True
        Me.lblClient.Location = New Drawing.Point(11, 7)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.Size = New Drawing.Size(33, 13)
        Me.lblClient.TabIndex = 26
        Me.lblClient.Text = "Client"
        '
        'lblAffaire
        '
        Me.lblAffaire.AutoSize = True
        Me.lblAffaire.Location = New Drawing.Point(11, 30)
        Me.lblAffaire.Name = "lblAffaire"
        Me.lblAffaire.Size = New Drawing.Size(37, 13)
        Me.lblAffaire.TabIndex = 28
        Me.lblAffaire.Text = "Affaire"
        '
        'lblTache
        '
        Me.lblTache.AutoSize = True
        Me.lblTache.Location = New Drawing.Point(11, 60)
        Me.lblTache.Name = "lblTache"
        Me.lblTache.Size = New Drawing.Size(38, 13)
        Me.lblTache.TabIndex = 30
        Me.lblTache.Text = "Tâche"
        '
        'lblOP
        '
        Me.lblOP.AutoSize = True
        Me.lblOP.Location = New Drawing.Point(11, 86)
        Me.lblOP.Name = "lblOP"
        Me.lblOP.Size = New Drawing.Size(22, 13)
        Me.lblOP.TabIndex = 32
        Me.lblOP.Text = "OP"
        '
        'lblDebut
        '
        Me.lblDebut.AutoSize = True
        Me.lblDebut.Location = New Drawing.Point(11, 227)
        Me.lblDebut.Name = "lblDebut"
        Me.lblDebut.Size = New Drawing.Size(47, 13)
        Me.lblDebut.TabIndex = 35
        Me.lblDebut.Text = "Début le"
        '
        'lblFin
        '
        Me.lblFin.AutoSize = True
        Me.lblFin.Location = New Drawing.Point(11, 259)
        Me.lblFin.Name = "lblFin"
        Me.lblFin.Size = New Drawing.Size(32, 13)
        Me.lblFin.TabIndex = 36
        Me.lblFin.Text = "Fin le"
        '
        'chkLieu
        '
        Me.chkLieu.AutoSize = True
        Me.chkLieu.Enabled = False
        Me.chkLieu.Location = New Drawing.Point(64, 157)
        Me.chkLieu.Name = "chkLieu"
        Me.chkLieu.Size = New Drawing.Size(89, 17)
        Me.chkLieu.TabIndex = 51
        Me.chkLieu.TabStop = False
        Me.chkLieu.Text = "Chez le client"
        Me.chkLieu.UseVisualStyleBackColor = True
        '
        'lblSujet
        '
        Me.lblSujet.AutoSize = True
        Me.lblSujet.Location = New Drawing.Point(11, 131)
        Me.lblSujet.Name = "lblSujet"
        Me.lblSujet.Size = New Drawing.Size(31, 13)
        Me.lblSujet.TabIndex = 20
        Me.lblSujet.Text = "Sujet"
        '
        'lblQui
        '
        Me.lblQui.AutoSize = True
        Me.lblQui.Location = New Drawing.Point(11, 183)
        Me.lblQui.Name = "lblQui"
        Me.lblQui.Size = New Drawing.Size(23, 13)
        Me.lblQui.TabIndex = 42
        Me.lblQui.Text = "Qui"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Left) _
            Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.txtNumeroOperation)
        Me.Panel1.Controls.Add(Me.txtHeureFin)
        Me.Panel1.Controls.Add(Me.txtHeureDebut)
        Me.Panel1.Controls.Add(Me.txtDateFin)
        Me.Panel1.Controls.Add(Me.txtDateDebut)
        Me.Panel1.Controls.Add(Me.txtMatricule)
        Me.Panel1.Controls.Add(Me.txtAFacturer)
        Me.Panel1.Controls.Add(Me.txtAFaire)
        Me.Panel1.Controls.Add(Me.txtSujet)
        Me.Panel1.Controls.Add(Me.txtOperation)
        Me.Panel1.Controls.Add(Me.txtTache)
        Me.Panel1.Controls.Add(Me.txtAffaire)
        Me.Panel1.Controls.Add(Me.txtClient)
        Me.Panel1.Controls.Add(Me.lblQui)
        Me.Panel1.Controls.Add(Me.lblSujet)
        Me.Panel1.Controls.Add(Me.chkLieu)
        Me.Panel1.Controls.Add(Me.lblFin)
        Me.Panel1.Controls.Add(Me.lblDebut)
        Me.Panel1.Controls.Add(Me.lblOP)
        Me.Panel1.Controls.Add(Me.lblTache)
        Me.Panel1.Controls.Add(Me.lblAffaire)
        Me.Panel1.Controls.Add(Me.lblClient)
        Me.Panel1.Location = New Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New Drawing.Size(581, 281)
        Me.Panel1.TabIndex = 27
        '
        'txtNumeroOperation
        '
        Me.txtNumeroOperation.Anchor = CType(((Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Left) _
            Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        Me.txtNumeroOperation.BackColor = Drawing.SystemColors.Window
        Me.txtNumeroOperation.Location = New Drawing.Point(488, 83)
        Me.txtNumeroOperation.Name = "txtNumeroOperation"
        Me.txtNumeroOperation.ReadOnly = True
        Me.txtNumeroOperation.Size = New Drawing.Size(90, 20)
        Me.txtNumeroOperation.TabIndex = 44
        '
        'txtHeureFin
        '
        Me.txtHeureFin.BackColor = Drawing.SystemColors.Window
        Me.txtHeureFin.Location = New Drawing.Point(185, 256)
        Me.txtHeureFin.Name = "txtHeureFin"
        Me.txtHeureFin.ReadOnly = True
        Me.txtHeureFin.Size = New Drawing.Size(57, 20)
        Me.txtHeureFin.TabIndex = 58
        '
        'txtHeureDebut
        '
        Me.txtHeureDebut.BackColor = Drawing.SystemColors.Window
        Me.txtHeureDebut.Location = New Drawing.Point(185, 224)
        Me.txtHeureDebut.Name = "txtHeureDebut"
        Me.txtHeureDebut.ReadOnly = True
        Me.txtHeureDebut.Size = New Drawing.Size(57, 20)
        Me.txtHeureDebut.TabIndex = 56
        '
        'txtDateFin
        '
        Me.txtDateFin.BackColor = Drawing.SystemColors.Window
        Me.txtDateFin.Location = New Drawing.Point(64, 256)
        Me.txtDateFin.Name = "txtDateFin"
        Me.txtDateFin.ReadOnly = True
        Me.txtDateFin.Size = New Drawing.Size(115, 20)
        Me.txtDateFin.TabIndex = 57
        '
        'txtDateDebut
        '
        Me.txtDateDebut.BackColor = Drawing.SystemColors.Window
        Me.txtDateDebut.Location = New Drawing.Point(64, 224)
        Me.txtDateDebut.Name = "txtDateDebut"
        Me.txtDateDebut.ReadOnly = True
        Me.txtDateDebut.Size = New Drawing.Size(115, 20)
        Me.txtDateDebut.TabIndex = 55
        '
        'txtMatricule
        '
        Me.txtMatricule.BackColor = Drawing.SystemColors.Window
        Me.txtMatricule.Location = New Drawing.Point(64, 180)
        Me.txtMatricule.Name = "txtMatricule"
        Me.txtMatricule.ReadOnly = True
        Me.txtMatricule.Size = New Drawing.Size(178, 20)
        Me.txtMatricule.TabIndex = 54
        '
        'txtAFacturer
        '
        Me.txtAFacturer.BackColor = Drawing.SystemColors.Window
        Me.txtAFacturer.Location = New Drawing.Point(164, 154)
        Me.txtAFacturer.Name = "txtAFacturer"
        Me.txtAFacturer.ReadOnly = True
        Me.txtAFacturer.Size = New Drawing.Size(115, 20)
        Me.txtAFacturer.TabIndex = 52
        '
        'txtAFaire
        '
        Me.txtAFaire.BackColor = Drawing.SystemColors.Window
        Me.txtAFaire.Location = New Drawing.Point(285, 154)
        Me.txtAFaire.Name = "txtAFaire"
        Me.txtAFaire.ReadOnly = True
        Me.txtAFaire.Size = New Drawing.Size(115, 20)
        Me.txtAFaire.TabIndex = 53
        '
        'txtSujet
        '
        Me.txtSujet.Anchor = CType(((Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Left) _
            Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        Me.txtSujet.BackColor = Drawing.SystemColors.Window
        Me.txtSujet.Location = New Drawing.Point(64, 128)
        Me.txtSujet.Name = "txtSujet"
        Me.txtSujet.ReadOnly = True
        Me.txtSujet.Size = New Drawing.Size(514, 20)
        Me.txtSujet.TabIndex = 50
        '
        'txtOperation
        '
        Me.txtOperation.BackColor = Drawing.SystemColors.Window
        Me.txtOperation.Location = New Drawing.Point(64, 83)
        Me.txtOperation.Name = "txtOperation"
        Me.txtOperation.ReadOnly = True
        Me.txtOperation.Size = New Drawing.Size(418, 20)
        Me.txtOperation.TabIndex = 43
        '
        'txtTache
        '
        Me.txtTache.Anchor = CType(((Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Left) _
            Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        Me.txtTache.BackColor = Drawing.SystemColors.Window
        Me.txtTache.Location = New Drawing.Point(64, 57)
        Me.txtTache.Name = "txtTache"
        Me.txtTache.ReadOnly = True
        Me.txtTache.Size = New Drawing.Size(514, 20)
        Me.txtTache.TabIndex = 42
        '
        'txtAffaire
        '
        Me.txtAffaire.Anchor = CType(((Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Left) _
            Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        Me.txtAffaire.BackColor = Drawing.SystemColors.Window
        Me.txtAffaire.Location = New Drawing.Point(64, 30)
        Me.txtAffaire.Name = "txtAffaire"
        Me.txtAffaire.ReadOnly = True
        Me.txtAffaire.Size = New Drawing.Size(514, 20)
        Me.txtAffaire.TabIndex = 41
        '
        'txtClient
        '
        Me.txtClient.Anchor = CType(((Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Left) _
            Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        Me.txtClient.BackColor = Drawing.SystemColors.Window
        Me.txtClient.Location = New Drawing.Point(64, 4)
        Me.txtClient.Name = "txtClient"
        Me.txtClient.ReadOnly = True
        Me.txtClient.Size = New Drawing.Size(514, 20)
        Me.txtClient.TabIndex = 40
        '
        'txtTexte
        '
        Me.txtTexte.Anchor = CType((((Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Bottom) _
            Or Windows.Forms.AnchorStyles.Left) _
            Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        Me.txtTexte.Location = New Drawing.Point(3, 290)
        Me.txtTexte.Multiline = True
        Me.txtTexte.Name = "txtTexte"
        Me.txtTexte.Size = New Drawing.Size(581, 128)
        Me.txtTexte.TabIndex = 53
        '
        'TacheForm
        '
        Me.AutoScaleDimensions = New Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = Windows.Forms.AutoScaleMode.Font
        Me.BackColor = Drawing.SystemColors.Control
        Me.Controls.Add(Me.txtTexte)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "TacheForm"
        Me.Size = New Drawing.Size(587, 421)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
