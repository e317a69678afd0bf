<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogParameter
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.panelOKCancel = New System.Windows.Forms.TableLayoutPanel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.tabTaches = New System.Windows.Forms.TabPage()
        Me.lblTachesNDOS = New System.Windows.Forms.Label()
        Me.lblTachesAPPL = New System.Windows.Forms.Label()
        Me.txtTachesNDOS = New System.Windows.Forms.TextBox()
        Me.txtTachesAPPL = New System.Windows.Forms.TextBox()
        Me.txtTachesCalendrier = New System.Windows.Forms.TextBox()
        Me.chkTachesSynchroniser = New System.Windows.Forms.CheckBox()
        Me.lblTachesCalendrier = New System.Windows.Forms.Label()
        Me.lstBoxTachesIntervalle = New System.Windows.Forms.ComboBox()
        Me.lblBoxTachesIntervalle = New System.Windows.Forms.Label()
        Me.tabActions = New System.Windows.Forms.TabPage()
        Me.chkActionsSynchroniser = New System.Windows.Forms.CheckBox()
        Me.lblActionsCalendrier = New System.Windows.Forms.Label()
        Me.txtActionsCalendrier = New System.Windows.Forms.TextBox()
        Me.lstBoxActionsInterval = New System.Windows.Forms.ComboBox()
        Me.lblActionsInterval = New System.Windows.Forms.Label()
        Me.tabSynchronization = New System.Windows.Forms.TabPage()
        Me.lstBoxInteralleMaj = New System.Windows.Forms.ComboBox()
        Me.lblBoxInteralleMaj = New System.Windows.Forms.Label()
        Me.lstBoxSynchAuto = New System.Windows.Forms.ComboBox()
        Me.txtLastSynch = New System.Windows.Forms.TextBox()
        Me.lblLastSynch = New System.Windows.Forms.Label()
        Me.lblState = New System.Windows.Forms.Label()
        Me.tabConnection = New System.Windows.Forms.TabPage()
        Me.lblMainLibrary = New System.Windows.Forms.Label()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.txtMainLibrary = New System.Windows.Forms.TextBox()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.txtHost = New System.Windows.Forms.TextBox()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.tabControl = New System.Windows.Forms.TabControl()
        Me.tabEmails = New System.Windows.Forms.TabPage()
        Me.chkEmailsOpenAfterSaveInEureka = New System.Windows.Forms.CheckBox()
        Me.chkEmailsMoveAfterSaveInEureka = New System.Windows.Forms.CheckBox()
        Me.txtEmailsDossier = New System.Windows.Forms.TextBox()
        Me.lbltxtDossierEmails = New System.Windows.Forms.Label()
        Me.panelOKCancel.SuspendLayout()
        Me.tabTaches.SuspendLayout()
        Me.tabActions.SuspendLayout()
        Me.tabSynchronization.SuspendLayout()
        Me.tabConnection.SuspendLayout()
        Me.tabControl.SuspendLayout()
        Me.tabEmails.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelOKCancel
        '
        Me.panelOKCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelOKCancel.ColumnCount = 2
        Me.panelOKCancel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panelOKCancel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panelOKCancel.Controls.Add(Me.btnOK, 0, 0)
        Me.panelOKCancel.Controls.Add(Me.btnCancel, 1, 0)
        Me.panelOKCancel.Location = New System.Drawing.Point(405, 231)
        Me.panelOKCancel.Name = "panelOKCancel"
        Me.panelOKCancel.RowCount = 1
        Me.panelOKCancel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panelOKCancel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.panelOKCancel.Size = New System.Drawing.Size(146, 29)
        Me.panelOKCancel.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOK.Location = New System.Drawing.Point(3, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(67, 23)
        Me.btnOK.TabIndex = 80
        Me.btnOK.TabStop = False
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(76, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 90
        Me.btnCancel.TabStop = False
        Me.btnCancel.Text = "Annuler"
        '
        'tabTaches
        '
        Me.tabTaches.BackColor = System.Drawing.SystemColors.Window
        Me.tabTaches.Controls.Add(Me.lblTachesNDOS)
        Me.tabTaches.Controls.Add(Me.lblTachesAPPL)
        Me.tabTaches.Controls.Add(Me.txtTachesNDOS)
        Me.tabTaches.Controls.Add(Me.txtTachesAPPL)
        Me.tabTaches.Controls.Add(Me.txtTachesCalendrier)
        Me.tabTaches.Controls.Add(Me.chkTachesSynchroniser)
        Me.tabTaches.Controls.Add(Me.lblTachesCalendrier)
        Me.tabTaches.Controls.Add(Me.lstBoxTachesIntervalle)
        Me.tabTaches.Controls.Add(Me.lblBoxTachesIntervalle)
        Me.tabTaches.Location = New System.Drawing.Point(4, 22)
        Me.tabTaches.Name = "tabTaches"
        Me.tabTaches.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTaches.Size = New System.Drawing.Size(531, 190)
        Me.tabTaches.TabIndex = 3
        Me.tabTaches.Text = "Planning interne"
        '
        'lblTachesNDOS
        '
        Me.lblTachesNDOS.AutoSize = True
        Me.lblTachesNDOS.Location = New System.Drawing.Point(3, 114)
        Me.lblTachesNDOS.Name = "lblTachesNDOS"
        Me.lblTachesNDOS.Size = New System.Drawing.Size(38, 13)
        Me.lblTachesNDOS.TabIndex = 73
        Me.lblTachesNDOS.Text = "NDOS"
        '
        'lblTachesAPPL
        '
        Me.lblTachesAPPL.AutoSize = True
        Me.lblTachesAPPL.Location = New System.Drawing.Point(3, 88)
        Me.lblTachesAPPL.Name = "lblTachesAPPL"
        Me.lblTachesAPPL.Size = New System.Drawing.Size(34, 13)
        Me.lblTachesAPPL.TabIndex = 72
        Me.lblTachesAPPL.Text = "APPL"
        '
        'txtTachesNDOS
        '
        Me.txtTachesNDOS.BackColor = System.Drawing.SystemColors.Window
        Me.txtTachesNDOS.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtTachesNDOS.Location = New System.Drawing.Point(139, 111)
        Me.txtTachesNDOS.Name = "txtTachesNDOS"
        Me.txtTachesNDOS.ShortcutsEnabled = False
        Me.txtTachesNDOS.Size = New System.Drawing.Size(160, 20)
        Me.txtTachesNDOS.TabIndex = 71
        '
        'txtTachesAPPL
        '
        Me.txtTachesAPPL.BackColor = System.Drawing.SystemColors.Window
        Me.txtTachesAPPL.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtTachesAPPL.Location = New System.Drawing.Point(139, 85)
        Me.txtTachesAPPL.Name = "txtTachesAPPL"
        Me.txtTachesAPPL.ShortcutsEnabled = False
        Me.txtTachesAPPL.Size = New System.Drawing.Size(160, 20)
        Me.txtTachesAPPL.TabIndex = 70
        '
        'txtTachesCalendrier
        '
        Me.txtTachesCalendrier.BackColor = System.Drawing.SystemColors.Window
        Me.txtTachesCalendrier.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtTachesCalendrier.Enabled = False
        Me.txtTachesCalendrier.Location = New System.Drawing.Point(139, 59)
        Me.txtTachesCalendrier.Name = "txtTachesCalendrier"
        Me.txtTachesCalendrier.ReadOnly = True
        Me.txtTachesCalendrier.ShortcutsEnabled = False
        Me.txtTachesCalendrier.Size = New System.Drawing.Size(160, 20)
        Me.txtTachesCalendrier.TabIndex = 2
        '
        'chkTachesSynchroniser
        '
        Me.chkTachesSynchroniser.AutoSize = True
        Me.chkTachesSynchroniser.Location = New System.Drawing.Point(6, 6)
        Me.chkTachesSynchroniser.Name = "chkTachesSynchroniser"
        Me.chkTachesSynchroniser.Size = New System.Drawing.Size(87, 17)
        Me.chkTachesSynchroniser.TabIndex = 0
        Me.chkTachesSynchroniser.Text = "Synchroniser"
        Me.chkTachesSynchroniser.UseVisualStyleBackColor = True
        '
        'lblTachesCalendrier
        '
        Me.lblTachesCalendrier.AutoSize = True
        Me.lblTachesCalendrier.Location = New System.Drawing.Point(3, 62)
        Me.lblTachesCalendrier.Name = "lblTachesCalendrier"
        Me.lblTachesCalendrier.Size = New System.Drawing.Size(54, 13)
        Me.lblTachesCalendrier.TabIndex = 69
        Me.lblTachesCalendrier.Text = "Calendrier"
        '
        'lstBoxTachesIntervalle
        '
        Me.lstBoxTachesIntervalle.BackColor = System.Drawing.SystemColors.Window
        Me.lstBoxTachesIntervalle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstBoxTachesIntervalle.Location = New System.Drawing.Point(139, 32)
        Me.lstBoxTachesIntervalle.Name = "lstBoxTachesIntervalle"
        Me.lstBoxTachesIntervalle.Size = New System.Drawing.Size(160, 21)
        Me.lstBoxTachesIntervalle.TabIndex = 1
        '
        'lblBoxTachesIntervalle
        '
        Me.lblBoxTachesIntervalle.AutoSize = True
        Me.lblBoxTachesIntervalle.Location = New System.Drawing.Point(3, 35)
        Me.lblBoxTachesIntervalle.Name = "lblBoxTachesIntervalle"
        Me.lblBoxTachesIntervalle.Size = New System.Drawing.Size(43, 13)
        Me.lblBoxTachesIntervalle.TabIndex = 65
        Me.lblBoxTachesIntervalle.Text = "Période"
        '
        'tabActions
        '
        Me.tabActions.BackColor = System.Drawing.SystemColors.Window
        Me.tabActions.Controls.Add(Me.chkActionsSynchroniser)
        Me.tabActions.Controls.Add(Me.lblActionsCalendrier)
        Me.tabActions.Controls.Add(Me.txtActionsCalendrier)
        Me.tabActions.Controls.Add(Me.lstBoxActionsInterval)
        Me.tabActions.Controls.Add(Me.lblActionsInterval)
        Me.tabActions.Location = New System.Drawing.Point(4, 22)
        Me.tabActions.Name = "tabActions"
        Me.tabActions.Padding = New System.Windows.Forms.Padding(3)
        Me.tabActions.Size = New System.Drawing.Size(531, 190)
        Me.tabActions.TabIndex = 2
        Me.tabActions.Text = "Planning des actions commerciales"
        '
        'chkActionsSynchroniser
        '
        Me.chkActionsSynchroniser.AutoSize = True
        Me.chkActionsSynchroniser.Location = New System.Drawing.Point(6, 6)
        Me.chkActionsSynchroniser.Name = "chkActionsSynchroniser"
        Me.chkActionsSynchroniser.Size = New System.Drawing.Size(87, 17)
        Me.chkActionsSynchroniser.TabIndex = 0
        Me.chkActionsSynchroniser.Text = "Synchroniser"
        Me.chkActionsSynchroniser.UseVisualStyleBackColor = True
        '
        'lblActionsCalendrier
        '
        Me.lblActionsCalendrier.AutoSize = True
        Me.lblActionsCalendrier.Location = New System.Drawing.Point(3, 62)
        Me.lblActionsCalendrier.Name = "lblActionsCalendrier"
        Me.lblActionsCalendrier.Size = New System.Drawing.Size(54, 13)
        Me.lblActionsCalendrier.TabIndex = 61
        Me.lblActionsCalendrier.Text = "Calendrier"
        '
        'txtActionsCalendrier
        '
        Me.txtActionsCalendrier.BackColor = System.Drawing.SystemColors.Window
        Me.txtActionsCalendrier.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtActionsCalendrier.Enabled = False
        Me.txtActionsCalendrier.Location = New System.Drawing.Point(139, 59)
        Me.txtActionsCalendrier.Name = "txtActionsCalendrier"
        Me.txtActionsCalendrier.ReadOnly = True
        Me.txtActionsCalendrier.ShortcutsEnabled = False
        Me.txtActionsCalendrier.Size = New System.Drawing.Size(160, 20)
        Me.txtActionsCalendrier.TabIndex = 2
        '
        'lstBoxActionsInterval
        '
        Me.lstBoxActionsInterval.BackColor = System.Drawing.SystemColors.Window
        Me.lstBoxActionsInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstBoxActionsInterval.Location = New System.Drawing.Point(139, 32)
        Me.lstBoxActionsInterval.Name = "lstBoxActionsInterval"
        Me.lstBoxActionsInterval.Size = New System.Drawing.Size(160, 21)
        Me.lstBoxActionsInterval.TabIndex = 1
        '
        'lblActionsInterval
        '
        Me.lblActionsInterval.AutoSize = True
        Me.lblActionsInterval.Location = New System.Drawing.Point(3, 35)
        Me.lblActionsInterval.Name = "lblActionsInterval"
        Me.lblActionsInterval.Size = New System.Drawing.Size(43, 13)
        Me.lblActionsInterval.TabIndex = 55
        Me.lblActionsInterval.Text = "Période"
        '
        'tabSynchronization
        '
        Me.tabSynchronization.BackColor = System.Drawing.SystemColors.Window
        Me.tabSynchronization.Controls.Add(Me.lstBoxInteralleMaj)
        Me.tabSynchronization.Controls.Add(Me.lblBoxInteralleMaj)
        Me.tabSynchronization.Controls.Add(Me.lstBoxSynchAuto)
        Me.tabSynchronization.Controls.Add(Me.txtLastSynch)
        Me.tabSynchronization.Controls.Add(Me.lblLastSynch)
        Me.tabSynchronization.Controls.Add(Me.lblState)
        Me.tabSynchronization.Location = New System.Drawing.Point(4, 22)
        Me.tabSynchronization.Name = "tabSynchronization"
        Me.tabSynchronization.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSynchronization.Size = New System.Drawing.Size(531, 190)
        Me.tabSynchronization.TabIndex = 1
        Me.tabSynchronization.Text = "Synchronisation"
        '
        'lstBoxInteralleMaj
        '
        Me.lstBoxInteralleMaj.BackColor = System.Drawing.SystemColors.Window
        Me.lstBoxInteralleMaj.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstBoxInteralleMaj.Location = New System.Drawing.Point(135, 59)
        Me.lstBoxInteralleMaj.Name = "lstBoxInteralleMaj"
        Me.lstBoxInteralleMaj.Size = New System.Drawing.Size(160, 21)
        Me.lstBoxInteralleMaj.TabIndex = 59
        '
        'lblBoxInteralleMaj
        '
        Me.lblBoxInteralleMaj.AutoSize = True
        Me.lblBoxInteralleMaj.Location = New System.Drawing.Point(3, 62)
        Me.lblBoxInteralleMaj.Name = "lblBoxInteralleMaj"
        Me.lblBoxInteralleMaj.Size = New System.Drawing.Size(118, 13)
        Me.lblBoxInteralleMaj.TabIndex = 58
        Me.lblBoxInteralleMaj.Text = "Intervalle de mise à jour"
        '
        'lstBoxSynchAuto
        '
        Me.lstBoxSynchAuto.BackColor = System.Drawing.SystemColors.Window
        Me.lstBoxSynchAuto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstBoxSynchAuto.Location = New System.Drawing.Point(135, 32)
        Me.lstBoxSynchAuto.Name = "lstBoxSynchAuto"
        Me.lstBoxSynchAuto.Size = New System.Drawing.Size(160, 21)
        Me.lstBoxSynchAuto.TabIndex = 51
        '
        'txtLastSynch
        '
        Me.txtLastSynch.BackColor = System.Drawing.SystemColors.Window
        Me.txtLastSynch.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtLastSynch.Location = New System.Drawing.Point(135, 6)
        Me.txtLastSynch.Name = "txtLastSynch"
        Me.txtLastSynch.ReadOnly = True
        Me.txtLastSynch.ShortcutsEnabled = False
        Me.txtLastSynch.Size = New System.Drawing.Size(160, 20)
        Me.txtLastSynch.TabIndex = 35
        '
        'lblLastSynch
        '
        Me.lblLastSynch.AutoSize = True
        Me.lblLastSynch.Location = New System.Drawing.Point(3, 9)
        Me.lblLastSynch.Name = "lblLastSynch"
        Me.lblLastSynch.Size = New System.Drawing.Size(123, 13)
        Me.lblLastSynch.TabIndex = 48
        Me.lblLastSynch.Text = "Dernière synchronisation"
        '
        'lblState
        '
        Me.lblState.AutoSize = True
        Me.lblState.Location = New System.Drawing.Point(3, 35)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(106, 13)
        Me.lblState.TabIndex = 45
        Me.lblState.Text = "Synchronisation auto"
        '
        'tabConnection
        '
        Me.tabConnection.BackColor = System.Drawing.SystemColors.Window
        Me.tabConnection.Controls.Add(Me.lblMainLibrary)
        Me.tabConnection.Controls.Add(Me.lblPassword)
        Me.tabConnection.Controls.Add(Me.txtPassword)
        Me.tabConnection.Controls.Add(Me.txtUser)
        Me.tabConnection.Controls.Add(Me.txtMainLibrary)
        Me.tabConnection.Controls.Add(Me.txtPort)
        Me.tabConnection.Controls.Add(Me.txtHost)
        Me.tabConnection.Controls.Add(Me.lblUser)
        Me.tabConnection.Controls.Add(Me.lblPort)
        Me.tabConnection.Controls.Add(Me.btnTest)
        Me.tabConnection.Controls.Add(Me.lblServer)
        Me.tabConnection.Location = New System.Drawing.Point(4, 22)
        Me.tabConnection.Margin = New System.Windows.Forms.Padding(0)
        Me.tabConnection.Name = "tabConnection"
        Me.tabConnection.Size = New System.Drawing.Size(531, 190)
        Me.tabConnection.TabIndex = 0
        Me.tabConnection.Text = "Connexion"
        '
        'lblMainLibrary
        '
        Me.lblMainLibrary.AutoSize = True
        Me.lblMainLibrary.Location = New System.Drawing.Point(3, 61)
        Me.lblMainLibrary.Name = "lblMainLibrary"
        Me.lblMainLibrary.Size = New System.Drawing.Size(60, 13)
        Me.lblMainLibrary.TabIndex = 48
        Me.lblMainLibrary.Text = "Main library"
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(3, 113)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(71, 13)
        Me.lblPassword.TabIndex = 47
        Me.lblPassword.Text = "Mot de passe"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(83, 110)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(199, 20)
        Me.txtPassword.TabIndex = 45
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(83, 84)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(199, 20)
        Me.txtUser.TabIndex = 44
        '
        'txtMainLibrary
        '
        Me.txtMainLibrary.Location = New System.Drawing.Point(83, 58)
        Me.txtMainLibrary.Name = "txtMainLibrary"
        Me.txtMainLibrary.Size = New System.Drawing.Size(199, 20)
        Me.txtMainLibrary.TabIndex = 43
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(83, 32)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(67, 20)
        Me.txtPort.TabIndex = 34
        '
        'txtHost
        '
        Me.txtHost.Location = New System.Drawing.Point(83, 6)
        Me.txtHost.Name = "txtHost"
        Me.txtHost.Size = New System.Drawing.Size(199, 20)
        Me.txtHost.TabIndex = 33
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.Location = New System.Drawing.Point(3, 87)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(53, 13)
        Me.lblUser.TabIndex = 46
        Me.lblUser.Text = "Utilisateur"
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(3, 35)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(26, 13)
        Me.lblPort.TabIndex = 42
        Me.lblPort.Text = "Port"
        '
        'btnTest
        '
        Me.btnTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTest.BackColor = System.Drawing.SystemColors.Control
        Me.btnTest.Location = New System.Drawing.Point(83, 136)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(199, 23)
        Me.btnTest.TabIndex = 50
        Me.btnTest.Text = "Connexion"
        Me.btnTest.UseVisualStyleBackColor = False
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Location = New System.Drawing.Point(3, 9)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(30, 13)
        Me.lblServer.TabIndex = 38
        Me.lblServer.Text = "Hôte"
        '
        'tabControl
        '
        Me.tabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabControl.Controls.Add(Me.tabConnection)
        Me.tabControl.Controls.Add(Me.tabSynchronization)
        Me.tabControl.Controls.Add(Me.tabActions)
        Me.tabControl.Controls.Add(Me.tabTaches)
        Me.tabControl.Controls.Add(Me.tabEmails)
        Me.tabControl.Location = New System.Drawing.Point(12, 12)
        Me.tabControl.Margin = New System.Windows.Forms.Padding(0)
        Me.tabControl.Name = "tabControl"
        Me.tabControl.SelectedIndex = 0
        Me.tabControl.Size = New System.Drawing.Size(539, 216)
        Me.tabControl.TabIndex = 30
        '
        'tabEmails
        '
        Me.tabEmails.Controls.Add(Me.chkEmailsOpenAfterSaveInEureka)
        Me.tabEmails.Controls.Add(Me.chkEmailsMoveAfterSaveInEureka)
        Me.tabEmails.Controls.Add(Me.txtEmailsDossier)
        Me.tabEmails.Controls.Add(Me.lbltxtDossierEmails)
        Me.tabEmails.Location = New System.Drawing.Point(4, 22)
        Me.tabEmails.Name = "tabEmails"
        Me.tabEmails.Padding = New System.Windows.Forms.Padding(3)
        Me.tabEmails.Size = New System.Drawing.Size(531, 190)
        Me.tabEmails.TabIndex = 4
        Me.tabEmails.Text = "Courrier"
        Me.tabEmails.UseVisualStyleBackColor = True
        '
        'chkEmailsOpenAfterSaveInEureka
        '
        Me.chkEmailsOpenAfterSaveInEureka.AutoSize = True
        Me.chkEmailsOpenAfterSaveInEureka.Location = New System.Drawing.Point(6, 58)
        Me.chkEmailsOpenAfterSaveInEureka.Name = "chkEmailsOpenAfterSaveInEureka"
        Me.chkEmailsOpenAfterSaveInEureka.Size = New System.Drawing.Size(311, 17)
        Me.chkEmailsOpenAfterSaveInEureka.TabIndex = 73
        Me.chkEmailsOpenAfterSaveInEureka.Text = "Ouvrir les messages après enregistrement dans Eurêka CRM"
        Me.chkEmailsOpenAfterSaveInEureka.UseVisualStyleBackColor = True
        '
        'chkEmailsMoveAfterSaveInEureka
        '
        Me.chkEmailsMoveAfterSaveInEureka.AutoSize = True
        Me.chkEmailsMoveAfterSaveInEureka.Enabled = False
        Me.chkEmailsMoveAfterSaveInEureka.Location = New System.Drawing.Point(6, 6)
        Me.chkEmailsMoveAfterSaveInEureka.Name = "chkEmailsMoveAfterSaveInEureka"
        Me.chkEmailsMoveAfterSaveInEureka.Size = New System.Drawing.Size(279, 17)
        Me.chkEmailsMoveAfterSaveInEureka.TabIndex = 72
        Me.chkEmailsMoveAfterSaveInEureka.Text = "Déplacer les messages enregistrés dans Eurêka CRM"
        Me.chkEmailsMoveAfterSaveInEureka.UseVisualStyleBackColor = True
        '
        'txtEmailsDossier
        '
        Me.txtEmailsDossier.BackColor = System.Drawing.SystemColors.Window
        Me.txtEmailsDossier.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtEmailsDossier.Enabled = False
        Me.txtEmailsDossier.Location = New System.Drawing.Point(62, 32)
        Me.txtEmailsDossier.Name = "txtEmailsDossier"
        Me.txtEmailsDossier.ReadOnly = True
        Me.txtEmailsDossier.ShortcutsEnabled = False
        Me.txtEmailsDossier.Size = New System.Drawing.Size(160, 20)
        Me.txtEmailsDossier.TabIndex = 70
        '
        'lbltxtDossierEmails
        '
        Me.lbltxtDossierEmails.AutoSize = True
        Me.lbltxtDossierEmails.Location = New System.Drawing.Point(6, 35)
        Me.lbltxtDossierEmails.Name = "lbltxtDossierEmails"
        Me.lbltxtDossierEmails.Size = New System.Drawing.Size(42, 13)
        Me.lbltxtDossierEmails.TabIndex = 71
        Me.lbltxtDossierEmails.Text = "Dossier"
        '
        'DialogParameter
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(559, 272)
        Me.Controls.Add(Me.tabControl)
        Me.Controls.Add(Me.panelOKCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogParameter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Paramètres"
        Me.TopMost = True
        Me.panelOKCancel.ResumeLayout(False)
        Me.tabTaches.ResumeLayout(False)
        Me.tabTaches.PerformLayout()
        Me.tabActions.ResumeLayout(False)
        Me.tabActions.PerformLayout()
        Me.tabSynchronization.ResumeLayout(False)
        Me.tabSynchronization.PerformLayout()
        Me.tabConnection.ResumeLayout(False)
        Me.tabConnection.PerformLayout()
        Me.tabControl.ResumeLayout(False)
        Me.tabEmails.ResumeLayout(False)
        Me.tabEmails.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panelOKCancel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents tabTaches As System.Windows.Forms.TabPage
    Friend WithEvents lblTachesNDOS As System.Windows.Forms.Label
    Friend WithEvents lblTachesAPPL As System.Windows.Forms.Label
    Friend WithEvents txtTachesNDOS As System.Windows.Forms.TextBox
    Friend WithEvents txtTachesAPPL As System.Windows.Forms.TextBox
    Friend WithEvents txtTachesCalendrier As System.Windows.Forms.TextBox
    Friend WithEvents chkTachesSynchroniser As System.Windows.Forms.CheckBox
    Friend WithEvents lblTachesCalendrier As System.Windows.Forms.Label
    Friend WithEvents lstBoxTachesIntervalle As System.Windows.Forms.ComboBox
    Friend WithEvents lblBoxTachesIntervalle As System.Windows.Forms.Label
    Friend WithEvents tabActions As System.Windows.Forms.TabPage
    Friend WithEvents chkActionsSynchroniser As System.Windows.Forms.CheckBox
    Friend WithEvents lblActionsCalendrier As System.Windows.Forms.Label
    Friend WithEvents txtActionsCalendrier As System.Windows.Forms.TextBox
    Friend WithEvents lstBoxActionsInterval As System.Windows.Forms.ComboBox
    Friend WithEvents lblActionsInterval As System.Windows.Forms.Label
    Friend WithEvents tabSynchronization As System.Windows.Forms.TabPage
    Friend WithEvents lstBoxInteralleMaj As System.Windows.Forms.ComboBox
    Friend WithEvents lblBoxInteralleMaj As System.Windows.Forms.Label
    Friend WithEvents lstBoxSynchAuto As System.Windows.Forms.ComboBox
    Friend WithEvents txtLastSynch As System.Windows.Forms.TextBox
    Friend WithEvents lblLastSynch As System.Windows.Forms.Label
    Friend WithEvents lblState As System.Windows.Forms.Label
    Friend WithEvents tabConnection As System.Windows.Forms.TabPage
    Friend WithEvents lblMainLibrary As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents txtMainLibrary As System.Windows.Forms.TextBox
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents txtHost As System.Windows.Forms.TextBox
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents tabControl As System.Windows.Forms.TabControl
    Friend WithEvents tabEmails As System.Windows.Forms.TabPage
    Friend WithEvents txtEmailsDossier As System.Windows.Forms.TextBox
    Friend WithEvents lbltxtDossierEmails As System.Windows.Forms.Label
    Friend WithEvents chkEmailsMoveAfterSaveInEureka As CheckBox
    Friend WithEvents chkEmailsOpenAfterSaveInEureka As CheckBox
End Class
