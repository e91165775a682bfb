Partial Public Class Form1

    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Browser = New System.Windows.Forms.WebBrowser()
        Me.txtrub = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnrech = New System.Windows.Forms.Button()
        Me.btn_reg = New System.Windows.Forms.Button()
        Me.lvreg = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvdept = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.sousrublist = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SelectColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btncherche = New System.Windows.Forms.Button()
        Me.txtrub2 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnmode = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.RichTextBox2 = New System.Windows.Forms.RichTextBox()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkprox = New System.Windows.Forms.CheckBox()
        Me.btnrech2 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ledept = New System.Windows.Forms.TextBox()
        Me.RubricButton = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btnarret = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.StreetTextBox = New System.Windows.Forms.TextBox()
        Me.boxsuiv = New System.Windows.Forms.CheckBox()
        Me.boxbtvalider = New System.Windows.Forms.CheckBox()
        Me.boxbttrouver = New System.Windows.Forms.CheckBox()
        Me.boxdemarrage = New System.Windows.Forms.CheckBox()
        Me.boxrubcomplete = New System.Windows.Forms.CheckBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FichierToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GestionDesCapturesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExporterDernièreCaptureVersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DossierProgrammeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SupprimerCaptureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EffacerCookiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuitterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LicenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActiverToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DésactiverToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AcheterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConseilsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuestionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutZenbenoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SystèmeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConseilsDutilisationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbcompte = New System.Windows.Forms.TextBox()
        Me.lblpatience = New System.Windows.Forms.Label()
        Me.btngestion = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkemails = New System.Windows.Forms.CheckBox()
        Me.chkcumul = New System.Windows.Forms.CheckBox()
        Me.txtcp = New System.Windows.Forms.TextBox()
        Me.ResetButton = New System.Windows.Forms.Button()
        Me.btreg_aucun = New System.Windows.Forms.Button()
        Me.boxloaded = New System.Windows.Forms.CheckBox()
        Me.chksuspend = New System.Windows.Forms.CheckBox()
        Me.chkmodrub = New System.Windows.Forms.CheckBox()
        Me.boutsuppr_dern = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblticket = New System.Windows.Forms.LinkLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.tempo = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnconseils = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.RichTextBox()
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.lblencours = New System.Windows.Forms.Label()
        Me.lbl_avert = New System.Windows.Forms.Label()
        Me.WB4 = New System.Windows.Forms.WebBrowser()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.NumDelai = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumDelai, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Browser
        '
        Me.Browser.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Browser.Location = New System.Drawing.Point(516, 163)
        Me.Browser.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Browser.MinimumSize = New System.Drawing.Size(30, 31)
        Me.Browser.Name = "Browser"
        Me.Browser.ScriptErrorsSuppressed = True
        Me.Browser.Size = New System.Drawing.Size(1882, 1306)
        Me.Browser.TabIndex = 0
        Me.Browser.Url = New System.Uri("", System.UriKind.Relative)
        '
        'txtrub
        '
        Me.txtrub.BackColor = System.Drawing.Color.Gold
        Me.txtrub.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtrub.ForeColor = System.Drawing.SystemColors.MenuHighlight
        Me.txtrub.Location = New System.Drawing.Point(114, 25)
        Me.txtrub.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtrub.Name = "txtrub"
        Me.txtrub.Size = New System.Drawing.Size(194, 38)
        Me.txtrub.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtrub, "entrez un mot clé" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Recherche intelligente des rubriques")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 33)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 25)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Mot-clé"
        Me.ToolTip1.SetToolTip(Me.Label1, "recherche des rubriques par mot-clé")
        '
        'btnrech
        '
        Me.btnrech.BackColor = System.Drawing.Color.Purple
        Me.btnrech.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnrech.ForeColor = System.Drawing.Color.White
        Me.btnrech.Location = New System.Drawing.Point(320, 17)
        Me.btnrech.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnrech.Name = "btnrech"
        Me.btnrech.Size = New System.Drawing.Size(156, 56)
        Me.btnrech.TabIndex = 5
        Me.btnrech.Text = "TROUVER"
        Me.btnrech.UseVisualStyleBackColor = False
        '
        'btn_reg
        '
        Me.btn_reg.Location = New System.Drawing.Point(636, 233)
        Me.btn_reg.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_reg.Name = "btn_reg"
        Me.btn_reg.Size = New System.Drawing.Size(88, 37)
        Me.btn_reg.TabIndex = 9
        Me.btn_reg.Text = "tous"
        Me.btn_reg.UseVisualStyleBackColor = True
        Me.btn_reg.Visible = False
        '
        'lvreg
        '
        Me.lvreg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvreg.CheckBoxes = True
        Me.lvreg.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.lvreg.HideSelection = False
        Me.lvreg.Location = New System.Drawing.Point(14, 856)
        Me.lvreg.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lvreg.Name = "lvreg"
        Me.lvreg.Size = New System.Drawing.Size(330, 610)
        Me.lvreg.TabIndex = 10
        Me.lvreg.UseCompatibleStateImageBehavior = False
        Me.lvreg.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "régions"
        Me.ColumnHeader2.Width = 218
        '
        'lvdept
        '
        Me.lvdept.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvdept.CheckBoxes = True
        Me.lvdept.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvdept.HideSelection = False
        Me.lvdept.Location = New System.Drawing.Point(354, 856)
        Me.lvdept.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lvdept.Name = "lvdept"
        Me.lvdept.Size = New System.Drawing.Size(146, 610)
        Me.lvdept.TabIndex = 11
        Me.lvdept.UseCompatibleStateImageBehavior = False
        Me.lvdept.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Dépts"
        Me.ColumnHeader1.Width = 137
        '
        'sousrublist
        '
        Me.sousrublist.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sousrublist.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.sousrublist.CheckBoxes = True
        Me.sousrublist.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.SelectColumnHeader})
        Me.sousrublist.HideSelection = False
        Me.sousrublist.Location = New System.Drawing.Point(836, 652)
        Me.sousrublist.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.sousrublist.Name = "sousrublist"
        Me.sousrublist.Size = New System.Drawing.Size(464, 433)
        Me.sousrublist.TabIndex = 12
        Me.sousrublist.UseCompatibleStateImageBehavior = False
        Me.sousrublist.View = System.Windows.Forms.View.Details
        Me.sousrublist.Visible = False
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "rubriques"
        Me.ColumnHeader3.Width = 303
        '
        'SelectColumnHeader
        '
        Me.SelectColumnHeader.Text = "sel"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 62)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(496, 483)
        Me.TabControl1.TabIndex = 13
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.Gold
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.btncherche)
        Me.TabPage1.Controls.Add(Me.btnrech)
        Me.TabPage1.Controls.Add(Me.txtrub)
        Me.TabPage1.Controls.Add(Me.txtrub2)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.btnmode)
        Me.TabPage1.Location = New System.Drawing.Point(8, 39)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage1.Size = New System.Drawing.Size(480, 436)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Pages Jaunes"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 142)
        Me.Label11.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(455, 125)
        Me.Label11.TabIndex = 27
        Me.Label11.Text = "1 - Entrez un mot-clé de recherche" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2 - Sélectionnez le département" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3 - Cliquez sur TROUVER ..." &
    " Patientez 3 sec..." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "     Le bouton TROUVER affiche LANCER" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "4 - Cliquez sur LANCER"
        '
        'btncherche
        '
        Me.btncherche.Image = My.Resources.Resources.go
        Me.btncherche.Location = New System.Drawing.Point(256, 21)
        Me.btncherche.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btncherche.Name = "btncherche"
        Me.btncherche.Size = New System.Drawing.Size(56, 48)
        Me.btncherche.TabIndex = 26
        Me.ToolTip1.SetToolTip(Me.btncherche, "recherche les rubriques contenant le mot inscrit dans la case ""comme""")
        Me.btncherche.UseVisualStyleBackColor = True
        Me.btncherche.Visible = False
        '
        'txtrub2
        '
        Me.txtrub2.BackColor = System.Drawing.Color.SteelBlue
        Me.txtrub2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtrub2.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.txtrub2.Location = New System.Drawing.Point(114, 25)
        Me.txtrub2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtrub2.Name = "txtrub2"
        Me.txtrub2.Size = New System.Drawing.Size(144, 38)
        Me.txtrub2.TabIndex = 25
        Me.ToolTip1.SetToolTip(Me.txtrub2, "entrez une partie du mot-clé")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.HotPink
        Me.Label5.Location = New System.Drawing.Point(310, 4)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(153, 25)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "mode mot-clé"
        Me.Label5.Visible = False
        '
        'btnmode
        '
        Me.btnmode.Location = New System.Drawing.Point(8, 4)
        Me.btnmode.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnmode.Name = "btnmode"
        Me.btnmode.Size = New System.Drawing.Size(296, 54)
        Me.btnmode.TabIndex = 23
        Me.btnmode.Text = "Passer en mode rubriques"
        Me.btnmode.UseVisualStyleBackColor = True
        Me.btnmode.Visible = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.RichTextBox2)
        Me.TabPage2.Controls.Add(Me.RichTextBox1)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.chkprox)
        Me.TabPage2.Controls.Add(Me.btnrech2)
        Me.TabPage2.Location = New System.Drawing.Point(8, 39)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabPage2.Size = New System.Drawing.Size(480, 436)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Pages Blanches"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(40, 98)
        Me.Label9.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(190, 25)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Recommandations"
        '
        'RichTextBox2
        '
        Me.RichTextBox2.Enabled = False
        Me.RichTextBox2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.RichTextBox2.Location = New System.Drawing.Point(46, 129)
        Me.RichTextBox2.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.RichTextBox2.Name = "RichTextBox2"
        Me.RichTextBox2.Size = New System.Drawing.Size(408, 139)
        Me.RichTextBox2.TabIndex = 12
        Me.RichTextBox2.Text = "Code postal:" & Global.Microsoft.VisualBasic.ChrW(10) & "Entrez le code postal seul" & Global.Microsoft.VisualBasic.ChrW(10) & "Si plusieurs communes sont" & Global.Microsoft.VisualBasic.ChrW(10) & "concernées par le code postal, " &
    Global.Microsoft.VisualBasic.ChrW(10) & "ajoutez la commune."
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Enabled = False
        Me.RichTextBox1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.RichTextBox1.Location = New System.Drawing.Point(46, 283)
        Me.RichTextBox1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(408, 75)
        Me.RichTextBox1.TabIndex = 11
        Me.RichTextBox1.Text = "Rue:  pour la rue victor hugo," & Global.Microsoft.VisualBasic.ChrW(10) & "indiquez seulement victor hugo"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.DarkSlateGray
        Me.Label8.Location = New System.Drawing.Point(40, 10)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(402, 85)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Sélectionnez la ville dans la page Web si un choix vous est proposé. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
    "NB: C'est le seul cas ou vous cliquez dans la page web"
        Me.Label8.Visible = False
        '
        'chkprox
        '
        Me.chkprox.AutoSize = True
        Me.chkprox.Location = New System.Drawing.Point(330, 323)
        Me.chkprox.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.chkprox.Name = "chkprox"
        Me.chkprox.Size = New System.Drawing.Size(149, 29)
        Me.chkprox.TabIndex = 43
        Me.chkprox.Text = "à proximité"
        Me.chkprox.UseVisualStyleBackColor = True
        Me.chkprox.Visible = False
        '
        'btnrech2
        '
        Me.btnrech2.BackColor = System.Drawing.Color.Purple
        Me.btnrech2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnrech2.ForeColor = System.Drawing.Color.White
        Me.btnrech2.Location = New System.Drawing.Point(108, 371)
        Me.btnrech2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnrech2.Name = "btnrech2"
        Me.btnrech2.Size = New System.Drawing.Size(184, 54)
        Me.btnrech2.TabIndex = 6
        Me.btnrech2.Text = "TROUVER"
        Me.btnrech2.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(732, 246)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(171, 25)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "DEPARTEMENT"
        Me.Label6.Visible = False
        '
        'ledept
        '
        Me.ledept.Location = New System.Drawing.Point(782, 275)
        Me.ledept.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ledept.MaxLength = 2
        Me.ledept.Name = "ledept"
        Me.ledept.Size = New System.Drawing.Size(80, 31)
        Me.ledept.TabIndex = 3
        Me.ledept.Visible = False
        '
        'RubricButton
        '
        Me.RubricButton.Location = New System.Drawing.Point(836, 1096)
        Me.RubricButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RubricButton.Name = "RubricButton"
        Me.RubricButton.Size = New System.Drawing.Size(174, 48)
        Me.RubricButton.TabIndex = 21
        Me.RubricButton.Tag = ""
        Me.RubricButton.Text = "cocher tout"
        Me.RubricButton.UseVisualStyleBackColor = True
        Me.RubricButton.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(1190, 1098)
        Me.Button2.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(114, 46)
        Me.Button2.TabIndex = 45
        Me.Button2.Text = "contrôle"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'btnarret
        '
        Me.btnarret.BackColor = System.Drawing.Color.Teal
        Me.btnarret.ForeColor = System.Drawing.Color.White
        Me.btnarret.Location = New System.Drawing.Point(368, 548)
        Me.btnarret.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnarret.Name = "btnarret"
        Me.btnarret.Size = New System.Drawing.Size(126, 77)
        Me.btnarret.TabIndex = 25
        Me.btnarret.Text = "Arret capture"
        Me.btnarret.UseVisualStyleBackColor = False
        Me.btnarret.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 675)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 25)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "QUI"
        Me.Label4.Visible = False
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(94, 669)
        Me.NameTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(252, 31)
        Me.NameTextBox.TabIndex = 49
        Me.NameTextBox.Visible = False
        '
        'StreetTextBox
        '
        Me.StreetTextBox.Location = New System.Drawing.Point(94, 623)
        Me.StreetTextBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.StreetTextBox.Name = "StreetTextBox"
        Me.StreetTextBox.Size = New System.Drawing.Size(252, 31)
        Me.StreetTextBox.TabIndex = 48
        Me.ToolTip1.SetToolTip(Me.StreetTextBox, "pour rue victor hugo, entrez seulement: victor hugo")
        Me.StreetTextBox.Visible = False
        '
        'boxsuiv
        '
        Me.boxsuiv.AutoSize = True
        Me.boxsuiv.Location = New System.Drawing.Point(1034, 62)
        Me.boxsuiv.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.boxsuiv.Name = "boxsuiv"
        Me.boxsuiv.Size = New System.Drawing.Size(83, 29)
        Me.boxsuiv.TabIndex = 14
        Me.boxsuiv.Text = "suiv"
        Me.boxsuiv.UseVisualStyleBackColor = True
        Me.boxsuiv.Visible = False
        '
        'boxbtvalider
        '
        Me.boxbtvalider.AutoSize = True
        Me.boxbtvalider.Location = New System.Drawing.Point(1288, 62)
        Me.boxbtvalider.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.boxbtvalider.Name = "boxbtvalider"
        Me.boxbtvalider.Size = New System.Drawing.Size(126, 29)
        Me.boxbtvalider.TabIndex = 15
        Me.boxbtvalider.Text = "btvalider"
        Me.boxbtvalider.UseVisualStyleBackColor = True
        Me.boxbtvalider.Visible = False
        '
        'boxbttrouver
        '
        Me.boxbttrouver.AutoSize = True
        Me.boxbttrouver.Location = New System.Drawing.Point(1428, 62)
        Me.boxbttrouver.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.boxbttrouver.Name = "boxbttrouver"
        Me.boxbttrouver.Size = New System.Drawing.Size(129, 29)
        Me.boxbttrouver.TabIndex = 16
        Me.boxbttrouver.Text = "bttrouver"
        Me.boxbttrouver.UseVisualStyleBackColor = True
        Me.boxbttrouver.Visible = False
        '
        'boxdemarrage
        '
        Me.boxdemarrage.AutoSize = True
        Me.boxdemarrage.Location = New System.Drawing.Point(1568, 62)
        Me.boxdemarrage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.boxdemarrage.Name = "boxdemarrage"
        Me.boxdemarrage.Size = New System.Drawing.Size(147, 29)
        Me.boxdemarrage.TabIndex = 17
        Me.boxdemarrage.Text = "demarrage"
        Me.boxdemarrage.UseVisualStyleBackColor = True
        Me.boxdemarrage.Visible = False
        '
        'boxrubcomplete
        '
        Me.boxrubcomplete.AutoSize = True
        Me.boxrubcomplete.Location = New System.Drawing.Point(1724, 62)
        Me.boxrubcomplete.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.boxrubcomplete.Name = "boxrubcomplete"
        Me.boxrubcomplete.Size = New System.Drawing.Size(162, 29)
        Me.boxrubcomplete.TabIndex = 18
        Me.boxrubcomplete.Text = "rubcomplete"
        Me.boxrubcomplete.UseVisualStyleBackColor = True
        Me.boxrubcomplete.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FichierToolStripMenuItem, Me.LicenceToolStripMenuItem, Me.ToolStripMenuItem1})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(8, 4, 0, 4)
        Me.MenuStrip1.Size = New System.Drawing.Size(2422, 44)
        Me.MenuStrip1.TabIndex = 19
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FichierToolStripMenuItem
        '
        Me.FichierToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GestionDesCapturesToolStripMenuItem, Me.ExporterDernièreCaptureVersToolStripMenuItem, Me.DossierProgrammeToolStripMenuItem, Me.SupprimerCaptureToolStripMenuItem, Me.EffacerCookiesToolStripMenuItem, Me.QuitterToolStripMenuItem})
        Me.FichierToolStripMenuItem.Name = "FichierToolStripMenuItem"
        Me.FichierToolStripMenuItem.Size = New System.Drawing.Size(97, 36)
        Me.FichierToolStripMenuItem.Text = "&Fichier"
        '
        'GestionDesCapturesToolStripMenuItem
        '
        Me.GestionDesCapturesToolStripMenuItem.Name = "GestionDesCapturesToolStripMenuItem"
        Me.GestionDesCapturesToolStripMenuItem.Size = New System.Drawing.Size(450, 38)
        Me.GestionDesCapturesToolStripMenuItem.Text = "Gestion des captures"
        '
        'ExporterDernièreCaptureVersToolStripMenuItem
        '
        Me.ExporterDernièreCaptureVersToolStripMenuItem.Name = "ExporterDernièreCaptureVersToolStripMenuItem"
        Me.ExporterDernièreCaptureVersToolStripMenuItem.Size = New System.Drawing.Size(450, 38)
        Me.ExporterDernièreCaptureVersToolStripMenuItem.Text = "Exporter dernière capture vers..."
        '
        'DossierProgrammeToolStripMenuItem
        '
        Me.DossierProgrammeToolStripMenuItem.Name = "DossierProgrammeToolStripMenuItem"
        Me.DossierProgrammeToolStripMenuItem.Size = New System.Drawing.Size(450, 38)
        Me.DossierProgrammeToolStripMenuItem.Text = "Dossier Programme"
        '
        'SupprimerCaptureToolStripMenuItem
        '
        Me.SupprimerCaptureToolStripMenuItem.Name = "SupprimerCaptureToolStripMenuItem"
        Me.SupprimerCaptureToolStripMenuItem.Size = New System.Drawing.Size(450, 38)
        Me.SupprimerCaptureToolStripMenuItem.Text = "Supprimer capture"
        '
        'EffacerCookiesToolStripMenuItem
        '
        Me.EffacerCookiesToolStripMenuItem.Name = "EffacerCookiesToolStripMenuItem"
        Me.EffacerCookiesToolStripMenuItem.Size = New System.Drawing.Size(450, 38)
        Me.EffacerCookiesToolStripMenuItem.Text = "Effacer cookies"
        '
        'QuitterToolStripMenuItem
        '
        Me.QuitterToolStripMenuItem.Name = "QuitterToolStripMenuItem"
        Me.QuitterToolStripMenuItem.Size = New System.Drawing.Size(450, 38)
        Me.QuitterToolStripMenuItem.Text = "&Quitter"
        '
        'LicenceToolStripMenuItem
        '
        Me.LicenceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActiverToolStripMenuItem, Me.DésactiverToolStripMenuItem, Me.AcheterToolStripMenuItem, Me.ConseilsToolStripMenuItem})
        Me.LicenceToolStripMenuItem.Name = "LicenceToolStripMenuItem"
        Me.LicenceToolStripMenuItem.Size = New System.Drawing.Size(106, 36)
        Me.LicenceToolStripMenuItem.Text = "Licence"
        '
        'ActiverToolStripMenuItem
        '
        Me.ActiverToolStripMenuItem.Name = "ActiverToolStripMenuItem"
        Me.ActiverToolStripMenuItem.Size = New System.Drawing.Size(224, 38)
        Me.ActiverToolStripMenuItem.Text = "Activer"
        '
        'DésactiverToolStripMenuItem
        '
        Me.DésactiverToolStripMenuItem.Name = "DésactiverToolStripMenuItem"
        Me.DésactiverToolStripMenuItem.Size = New System.Drawing.Size(224, 38)
        Me.DésactiverToolStripMenuItem.Text = "Désactiver"
        '
        'AcheterToolStripMenuItem
        '
        Me.AcheterToolStripMenuItem.Name = "AcheterToolStripMenuItem"
        Me.AcheterToolStripMenuItem.Size = New System.Drawing.Size(224, 38)
        Me.AcheterToolStripMenuItem.Text = "Acheter"
        '
        'ConseilsToolStripMenuItem
        '
        Me.ConseilsToolStripMenuItem.Name = "ConseilsToolStripMenuItem"
        Me.ConseilsToolStripMenuItem.Size = New System.Drawing.Size(224, 38)
        Me.ConseilsToolStripMenuItem.Text = "Conseils"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QuestionsToolStripMenuItem, Me.AboutZenbenoToolStripMenuItem, Me.SystèmeToolStripMenuItem, Me.ConseilsDutilisationToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(38, 36)
        Me.ToolStripMenuItem1.Text = "?"
        '
        'QuestionsToolStripMenuItem
        '
        Me.QuestionsToolStripMenuItem.Name = "QuestionsToolStripMenuItem"
        Me.QuestionsToolStripMenuItem.Size = New System.Drawing.Size(348, 38)
        Me.QuestionsToolStripMenuItem.Text = "Questions"
        '
        'AboutZenbenoToolStripMenuItem
        '
        Me.AboutZenbenoToolStripMenuItem.Name = "AboutZenbenoToolStripMenuItem"
        Me.AboutZenbenoToolStripMenuItem.Size = New System.Drawing.Size(348, 38)
        Me.AboutZenbenoToolStripMenuItem.Text = "Zenbeno..."
        '
        'SystèmeToolStripMenuItem
        '
        Me.SystèmeToolStripMenuItem.Name = "SystèmeToolStripMenuItem"
        Me.SystèmeToolStripMenuItem.Size = New System.Drawing.Size(348, 38)
        Me.SystèmeToolStripMenuItem.Text = "Système"
        '
        'ConseilsDutilisationToolStripMenuItem
        '
        Me.ConseilsDutilisationToolStripMenuItem.Name = "ConseilsDutilisationToolStripMenuItem"
        Me.ConseilsDutilisationToolStripMenuItem.Size = New System.Drawing.Size(348, 38)
        Me.ConseilsDutilisationToolStripMenuItem.Text = "Conseils d'utilisation..."
        '
        'tbcompte
        '
        Me.tbcompte.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbcompte.ForeColor = System.Drawing.SystemColors.MenuHighlight
        Me.tbcompte.Location = New System.Drawing.Point(516, 62)
        Me.tbcompte.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbcompte.Name = "tbcompte"
        Me.tbcompte.Size = New System.Drawing.Size(102, 44)
        Me.tbcompte.TabIndex = 21
        Me.tbcompte.Text = "0"
        Me.tbcompte.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblpatience
        '
        Me.lblpatience.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblpatience.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpatience.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblpatience.Location = New System.Drawing.Point(628, 62)
        Me.lblpatience.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblpatience.Name = "lblpatience"
        Me.lblpatience.Size = New System.Drawing.Size(1770, 46)
        Me.lblpatience.TabIndex = 22
        Me.lblpatience.Text = "Patientez...fermeture en cours..."
        '
        'btngestion
        '
        Me.btngestion.BackColor = System.Drawing.Color.Transparent
        Me.btngestion.Location = New System.Drawing.Point(544, 0)
        Me.btngestion.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btngestion.Name = "btngestion"
        Me.btngestion.Size = New System.Drawing.Size(322, 44)
        Me.btngestion.TabIndex = 20
        Me.btngestion.Text = "Table des captures"
        Me.btngestion.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btngestion, "Gestion des captures")
        Me.btngestion.UseVisualStyleBackColor = False
        '
        'chkemails
        '
        Me.chkemails.AutoSize = True
        Me.chkemails.Checked = True
        Me.chkemails.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkemails.Location = New System.Drawing.Point(14, 715)
        Me.chkemails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkemails.Name = "chkemails"
        Me.chkemails.Size = New System.Drawing.Size(231, 29)
        Me.chkemails.TabIndex = 28
        Me.chkemails.Text = "capturer les  emails"
        Me.ToolTip1.SetToolTip(Me.chkemails, "Capture les emails présents dans les formulaires. Ralentit un peu la capture des " &
        "pages." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Dans la gestion des tables, vous pourrez aussi enrichir la base en utili" &
        "sant le butineur.")
        Me.chkemails.UseVisualStyleBackColor = True
        '
        'chkcumul
        '
        Me.chkcumul.AutoSize = True
        Me.chkcumul.Location = New System.Drawing.Point(14, 758)
        Me.chkcumul.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.chkcumul.Name = "chkcumul"
        Me.chkcumul.Size = New System.Drawing.Size(294, 29)
        Me.chkcumul.TabIndex = 54
        Me.chkcumul.Text = "ajouter aux captures préc."
        Me.ToolTip1.SetToolTip(Me.chkcumul, "Ajouter à la capture précédente? " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & """OUI: les captures sont" &
        " ajoutées aux anciennes"" " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & """NON: la nouvelle capture écrase l'anc" &
        "ienne""")
        Me.chkcumul.UseVisualStyleBackColor = True
        '
        'txtcp
        '
        Me.txtcp.Location = New System.Drawing.Point(12, 577)
        Me.txtcp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtcp.Name = "txtcp"
        Me.txtcp.Size = New System.Drawing.Size(334, 31)
        Me.txtcp.TabIndex = 47
        Me.ToolTip1.SetToolTip(Me.txtcp, "code postal seulement recommandé! ajouter la ville au code postal si plusieurs co" &
        "mmunes concernées")
        Me.txtcp.Visible = False
        '
        'ResetButton
        '
        Me.ResetButton.Location = New System.Drawing.Point(368, 779)
        Me.ResetButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ResetButton.Name = "ResetButton"
        Me.ResetButton.Size = New System.Drawing.Size(124, 42)
        Me.ResetButton.TabIndex = 26
        Me.ResetButton.Text = "RAZ"
        Me.ResetButton.UseVisualStyleBackColor = True
        '
        'btreg_aucun
        '
        Me.btreg_aucun.Location = New System.Drawing.Point(636, 277)
        Me.btreg_aucun.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btreg_aucun.Name = "btreg_aucun"
        Me.btreg_aucun.Size = New System.Drawing.Size(90, 37)
        Me.btreg_aucun.TabIndex = 27
        Me.btreg_aucun.Text = "aucun"
        Me.btreg_aucun.UseVisualStyleBackColor = True
        Me.btreg_aucun.Visible = False
        '
        'boxloaded
        '
        Me.boxloaded.AutoSize = True
        Me.boxloaded.Location = New System.Drawing.Point(800, 65)
        Me.boxloaded.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.boxloaded.Name = "boxloaded"
        Me.boxloaded.Size = New System.Drawing.Size(109, 29)
        Me.boxloaded.TabIndex = 28
        Me.boxloaded.Text = "loaded"
        Me.boxloaded.UseVisualStyleBackColor = True
        Me.boxloaded.Visible = False
        '
        'chksuspend
        '
        Me.chksuspend.AutoSize = True
        Me.chksuspend.Location = New System.Drawing.Point(898, 63)
        Me.chksuspend.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chksuspend.Name = "chksuspend"
        Me.chksuspend.Size = New System.Drawing.Size(126, 29)
        Me.chksuspend.TabIndex = 31
        Me.chksuspend.Text = "suspend"
        Me.chksuspend.UseVisualStyleBackColor = True
        Me.chksuspend.Visible = False
        '
        'chkmodrub
        '
        Me.chkmodrub.AutoSize = True
        Me.chkmodrub.Location = New System.Drawing.Point(1138, 62)
        Me.chkmodrub.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkmodrub.Name = "chkmodrub"
        Me.chkmodrub.Size = New System.Drawing.Size(116, 29)
        Me.chkmodrub.TabIndex = 32
        Me.chkmodrub.Text = "modrub"
        Me.chkmodrub.UseVisualStyleBackColor = True
        Me.chkmodrub.Visible = False
        '
        'boutsuppr_dern
        '
        Me.boutsuppr_dern.Location = New System.Drawing.Point(892, 4)
        Me.boutsuppr_dern.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.boutsuppr_dern.Name = "boutsuppr_dern"
        Me.boutsuppr_dern.Size = New System.Drawing.Size(316, 38)
        Me.boutsuppr_dern.TabIndex = 33
        Me.boutsuppr_dern.Text = "Supprimer dernière capture"
        Me.boutsuppr_dern.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 7000
        '
        'lblticket
        '
        Me.lblticket.AutoSize = True
        Me.lblticket.BackColor = System.Drawing.SystemColors.MenuBar
        Me.lblticket.Location = New System.Drawing.Point(1256, 8)
        Me.lblticket.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblticket.Name = "lblticket"
        Me.lblticket.Size = New System.Drawing.Size(0, 25)
        Me.lblticket.TabIndex = 36
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.beosperson
        Me.PictureBox1.Location = New System.Drawing.Point(582, 396)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(258, 248)
        Me.PictureBox1.TabIndex = 37
        Me.PictureBox1.TabStop = False
        '
        'Timer2
        '
        Me.Timer2.Interval = 500
        '
        'tempo
        '
        Me.tempo.AutoSize = True
        Me.tempo.BackColor = System.Drawing.Color.White
        Me.tempo.Location = New System.Drawing.Point(1718, 4)
        Me.tempo.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tempo.Name = "tempo"
        Me.tempo.Size = New System.Drawing.Size(0, 25)
        Me.tempo.TabIndex = 39
        Me.tempo.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(520, 696)
        Me.Button1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(360, 98)
        Me.Button1.TabIndex = 40
        Me.Button1.Text = "Fermer les conseils"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnconseils
        '
        Me.btnconseils.Location = New System.Drawing.Point(286, -2)
        Me.btnconseils.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.btnconseils.Name = "btnconseils"
        Me.btnconseils.Size = New System.Drawing.Size(230, 48)
        Me.btnconseils.TabIndex = 41
        Me.btnconseils.Text = "Conseils"
        Me.btnconseils.UseVisualStyleBackColor = True
        Me.btnconseils.Visible = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label7.Location = New System.Drawing.Point(898, 213)
        Me.Label7.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(1366, 714)
        Me.Label7.TabIndex = 42
        Me.Label7.Text = resources.GetString("Label7.Text")
        '
        'Timer3
        '
        Me.Timer3.Interval = 1000
        '
        'lblencours
        '
        Me.lblencours.BackColor = System.Drawing.Color.Gold
        Me.lblencours.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblencours.ForeColor = System.Drawing.Color.White
        Me.lblencours.Location = New System.Drawing.Point(514, 117)
        Me.lblencours.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblencours.Name = "lblencours"
        Me.lblencours.Size = New System.Drawing.Size(240, 42)
        Me.lblencours.TabIndex = 47
        Me.lblencours.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_avert
        '
        Me.lbl_avert.AutoSize = True
        Me.lbl_avert.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_avert.ForeColor = System.Drawing.Color.Red
        Me.lbl_avert.Location = New System.Drawing.Point(792, 125)
        Me.lbl_avert.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lbl_avert.Name = "lbl_avert"
        Me.lbl_avert.Size = New System.Drawing.Size(0, 37)
        Me.lbl_avert.TabIndex = 48
        '
        'WB4
        '
        Me.WB4.Location = New System.Drawing.Point(2010, 0)
        Me.WB4.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.WB4.MinimumSize = New System.Drawing.Size(40, 38)
        Me.WB4.Name = "WB4"
        Me.WB4.Size = New System.Drawing.Size(226, 46)
        Me.WB4.TabIndex = 49
        Me.WB4.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(26, 796)
        Me.Label10.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(181, 25)
        Me.Label10.TabIndex = 53
        Me.Label10.Text = "Délai entre pages"
        '
        'NumDelai
        '
        Me.NumDelai.Location = New System.Drawing.Point(218, 796)
        Me.NumDelai.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.NumDelai.Name = "NumDelai"
        Me.NumDelai.Size = New System.Drawing.Size(70, 31)
        Me.NumDelai.TabIndex = 52
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 629)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 25)
        Me.Label3.TabIndex = 46
        Me.Label3.Text = "rue"
        Me.Label3.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 548)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(290, 25)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "Ville, code postal, région,etc)"
        Me.Label2.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.Gold
        Me.ClientSize = New System.Drawing.Size(2422, 1477)
        Me.Controls.Add(Me.chkcumul)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.NumDelai)
        Me.Controls.Add(Me.WB4)
        Me.Controls.Add(Me.chkemails)
        Me.Controls.Add(Me.txtcp)
        Me.Controls.Add(Me.Browser)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.StreetTextBox)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.RubricButton)
        Me.Controls.Add(Me.ledept)
        Me.Controls.Add(Me.lbl_avert)
        Me.Controls.Add(Me.btnarret)
        Me.Controls.Add(Me.lblencours)
        Me.Controls.Add(Me.sousrublist)
        Me.Controls.Add(Me.NameTextBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnconseils)
        Me.Controls.Add(Me.tempo)
        Me.Controls.Add(Me.boxdemarrage)
        Me.Controls.Add(Me.chkmodrub)
        Me.Controls.Add(Me.chksuspend)
        Me.Controls.Add(Me.btn_reg)
        Me.Controls.Add(Me.boxloaded)
        Me.Controls.Add(Me.btreg_aucun)
        Me.Controls.Add(Me.boxrubcomplete)
        Me.Controls.Add(Me.boxbttrouver)
        Me.Controls.Add(Me.boxbtvalider)
        Me.Controls.Add(Me.boxsuiv)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblticket)
        Me.Controls.Add(Me.boutsuppr_dern)
        Me.Controls.Add(Me.tbcompte)
        Me.Controls.Add(Me.btngestion)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.lvdept)
        Me.Controls.Add(Me.lvreg)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.lblpatience)
        Me.Controls.Add(Me.ResetButton)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label7)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumDelai, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
