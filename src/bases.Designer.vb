Partial Class bases
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.GoogleMapsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblcompteur = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.boutsuppr = New System.Windows.Forms.Button()
        Me.btnmarket = New System.Windows.Forms.Button()
        Me.btn_supprcoches = New System.Windows.Forms.Button()
        Me.btnimport2 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Radiosite = New System.Windows.Forms.RadioButton()
        Me.chknuls2 = New System.Windows.Forms.CheckBox()
        Me.Btndoubl2 = New System.Windows.Forms.Button()
        Me.Radionomadr2 = New System.Windows.Forms.RadioButton()
        Me.Radiomail2 = New System.Windows.Forms.RadioButton()
        Me.Radiofax2 = New System.Windows.Forms.RadioButton()
        Me.Radiotel2 = New System.Windows.Forms.RadioButton()
        Me.btn2access = New System.Windows.Forms.Button()
        Me.btn_supprdecoches = New System.Windows.Forms.Button()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Txtcontenu = New System.Windows.Forms.TextBox()
        Me.cmbchoice = New System.Windows.Forms.ComboBox()
        Me.btn_decocher = New System.Windows.Forms.Button()
        Me.btn_cocher = New System.Windows.Forms.Button()
        Me.cmbchamps = New System.Windows.Forms.ComboBox()
        Me.btn_rien = New System.Windows.Forms.Button()
        Me.btn_tout = New System.Windows.Forms.Button()
        Me.btn_export2 = New System.Windows.Forms.Button()
        Me.btn_csv_to_access = New System.Windows.Forms.Button()
        Me.ContactGrid = New System.Windows.Forms.DataGridView()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Numdelay = New System.Windows.Forms.NumericUpDown()
        Me.btnpagespro = New System.Windows.Forms.Button()
        Me.emailsuppl = New System.Windows.Forms.Button()
        Me.btnarreter = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.imgmailing = New System.Windows.Forms.PictureBox()
        Me.list1 = New System.Windows.Forms.ListBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FichierToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuitterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExporterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.WB111 = New System.Windows.Forms.WebBrowser()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel6.SuspendLayout()
        CType(Me.ContactGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        CType(Me.Numdelay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgmailing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GoogleMapsToolStripMenuItem1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(233, 40)
        '
        'GoogleMapsToolStripMenuItem1
        '
        Me.GoogleMapsToolStripMenuItem1.Name = "GoogleMapsToolStripMenuItem1"
        Me.GoogleMapsToolStripMenuItem1.Size = New System.Drawing.Size(232, 36)
        Me.GoogleMapsToolStripMenuItem1.Text = "Google Maps"
        '
        'lblcompteur
        '
        Me.lblcompteur.AutoSize = True
        Me.lblcompteur.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblcompteur.ForeColor = System.Drawing.Color.DodgerBlue
        Me.lblcompteur.Location = New System.Drawing.Point(524, 27)
        Me.lblcompteur.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblcompteur.Name = "lblcompteur"
        Me.lblcompteur.Size = New System.Drawing.Size(0, 32)
        Me.lblcompteur.TabIndex = 3
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(0, 106)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(2184, 1279)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.lblcompteur)
        Me.TabPage5.Controls.Add(Me.boutsuppr)
        Me.TabPage5.Controls.Add(Me.btnmarket)
        Me.TabPage5.Controls.Add(Me.btn_supprcoches)
        Me.TabPage5.Controls.Add(Me.btnimport2)
        Me.TabPage5.Controls.Add(Me.Label1)
        Me.TabPage5.Controls.Add(Me.Panel8)
        Me.TabPage5.Controls.Add(Me.btn2access)
        Me.TabPage5.Controls.Add(Me.btn_supprdecoches)
        Me.TabPage5.Controls.Add(Me.Panel6)
        Me.TabPage5.Controls.Add(Me.btn_rien)
        Me.TabPage5.Controls.Add(Me.btn_tout)
        Me.TabPage5.Controls.Add(Me.btn_export2)
        Me.TabPage5.Controls.Add(Me.btn_csv_to_access)
        Me.TabPage5.Controls.Add(Me.ContactGrid)
        Me.TabPage5.Controls.Add(Me.Panel5)
        Me.TabPage5.Location = New System.Drawing.Point(8, 39)
        Me.TabPage5.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(2168, 1232)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Table"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'boutsuppr
        '
        Me.boutsuppr.BackColor = System.Drawing.Color.Red
        Me.boutsuppr.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.boutsuppr.Location = New System.Drawing.Point(556, 102)
        Me.boutsuppr.Margin = New System.Windows.Forms.Padding(4)
        Me.boutsuppr.Name = "boutsuppr"
        Me.boutsuppr.Size = New System.Drawing.Size(142, 88)
        Me.boutsuppr.TabIndex = 41
        Me.boutsuppr.Text = "Supprimer capture"
        Me.boutsuppr.UseVisualStyleBackColor = False
        '
        'btnmarket
        '
        Me.btnmarket.Location = New System.Drawing.Point(1096, 196)
        Me.btnmarket.Margin = New System.Windows.Forms.Padding(4)
        Me.btnmarket.Name = "btnmarket"
        Me.btnmarket.Size = New System.Drawing.Size(314, 46)
        Me.btnmarket.TabIndex = 40
        Me.btnmarket.Text = "décocher Opposés marketing"
        Me.btnmarket.UseVisualStyleBackColor = True
        Me.btnmarket.Visible = False
        '
        'btn_supprcoches
        '
        Me.btn_supprcoches.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_supprcoches.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btn_supprcoches.Location = New System.Drawing.Point(316, 102)
        Me.btn_supprcoches.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_supprcoches.Name = "btn_supprcoches"
        Me.btn_supprcoches.Size = New System.Drawing.Size(218, 44)
        Me.btn_supprcoches.TabIndex = 39
        Me.btn_supprcoches.Text = "Suppr. cochés"
        Me.ToolTip1.SetToolTip(Me.btn_supprcoches, "Enlève les enregistrements de la grille sans les supprimer définitivement")
        Me.btn_supprcoches.UseVisualStyleBackColor = False
        '
        'btnimport2
        '
        Me.btnimport2.BackColor = System.Drawing.Color.LightSkyBlue
        Me.btnimport2.Location = New System.Drawing.Point(172, 12)
        Me.btnimport2.Margin = New System.Windows.Forms.Padding(4)
        Me.btnimport2.Name = "btnimport2"
        Me.btnimport2.Size = New System.Drawing.Size(136, 44)
        Me.btnimport2.TabIndex = 38
        Me.btnimport2.Text = "importer"
        Me.ToolTip1.SetToolTip(Me.btnimport2, "Importer un fichier existant sur votre poste de travail")
        Me.btnimport2.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Comic Sans MS", 13.8!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.LightSeaGreen
        Me.Label1.Location = New System.Drawing.Point(1778, 196)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 52)
        Me.Label1.TabIndex = 37
        Me.Label1.Visible = False
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.LightBlue
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel8.Controls.Add(Me.Radiosite)
        Me.Panel8.Controls.Add(Me.chknuls2)
        Me.Panel8.Controls.Add(Me.Btndoubl2)
        Me.Panel8.Controls.Add(Me.Radionomadr2)
        Me.Panel8.Controls.Add(Me.Radiomail2)
        Me.Panel8.Controls.Add(Me.Radiofax2)
        Me.Panel8.Controls.Add(Me.Radiotel2)
        Me.Panel8.Location = New System.Drawing.Point(22, 202)
        Me.Panel8.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(1050, 52)
        Me.Panel8.TabIndex = 36
        '
        'Radiosite
        '
        Me.Radiosite.AutoSize = True
        Me.Radiosite.Location = New System.Drawing.Point(760, 6)
        Me.Radiosite.Margin = New System.Windows.Forms.Padding(6)
        Me.Radiosite.Name = "Radiosite"
        Me.Radiosite.Size = New System.Drawing.Size(77, 29)
        Me.Radiosite.TabIndex = 6
        Me.Radiosite.TabStop = True
        Me.Radiosite.Text = "site"
        Me.Radiosite.UseVisualStyleBackColor = True
        '
        'chknuls2
        '
        Me.chknuls2.AutoSize = True
        Me.chknuls2.BackColor = System.Drawing.Color.LightBlue
        Me.chknuls2.Location = New System.Drawing.Point(856, 8)
        Me.chknuls2.Margin = New System.Windows.Forms.Padding(4)
        Me.chknuls2.Name = "chknuls2"
        Me.chknuls2.Size = New System.Drawing.Size(185, 29)
        Me.chknuls2.TabIndex = 5
        Me.chknuls2.Text = "supprimer nuls"
        Me.ToolTip1.SetToolTip(Me.chknuls2, "supprime les enregistrements nuls de la categorie sélectionnés")
        Me.chknuls2.UseVisualStyleBackColor = False
        '
        'Btndoubl2
        '
        Me.Btndoubl2.BackColor = System.Drawing.Color.LightCoral
        Me.Btndoubl2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btndoubl2.Location = New System.Drawing.Point(-4, -4)
        Me.Btndoubl2.Margin = New System.Windows.Forms.Padding(4)
        Me.Btndoubl2.Name = "Btndoubl2"
        Me.Btndoubl2.Size = New System.Drawing.Size(268, 52)
        Me.Btndoubl2.TabIndex = 4
        Me.Btndoubl2.Text = "Supprimer les doublons"
        Me.Btndoubl2.UseVisualStyleBackColor = False
        '
        'Radionomadr2
        '
        Me.Radionomadr2.AutoSize = True
        Me.Radionomadr2.BackColor = System.Drawing.Color.LightBlue
        Me.Radionomadr2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Radionomadr2.Location = New System.Drawing.Point(282, 6)
        Me.Radionomadr2.Margin = New System.Windows.Forms.Padding(4)
        Me.Radionomadr2.Name = "Radionomadr2"
        Me.Radionomadr2.Size = New System.Drawing.Size(185, 29)
        Me.Radionomadr2.TabIndex = 3
        Me.Radionomadr2.Text = "nom + adresse"
        Me.Radionomadr2.UseVisualStyleBackColor = False
        '
        'Radiomail2
        '
        Me.Radiomail2.AutoSize = True
        Me.Radiomail2.BackColor = System.Drawing.Color.LightBlue
        Me.Radiomail2.Checked = True
        Me.Radiomail2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Radiomail2.Location = New System.Drawing.Point(664, 6)
        Me.Radiomail2.Margin = New System.Windows.Forms.Padding(4)
        Me.Radiomail2.Name = "Radiomail2"
        Me.Radiomail2.Size = New System.Drawing.Size(82, 29)
        Me.Radiomail2.TabIndex = 2
        Me.Radiomail2.TabStop = True
        Me.Radiomail2.Text = "mail"
        Me.Radiomail2.UseVisualStyleBackColor = False
        '
        'Radiofax2
        '
        Me.Radiofax2.AutoSize = True
        Me.Radiofax2.BackColor = System.Drawing.Color.LightBlue
        Me.Radiofax2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Radiofax2.Location = New System.Drawing.Point(564, 6)
        Me.Radiofax2.Margin = New System.Windows.Forms.Padding(4)
        Me.Radiofax2.Name = "Radiofax2"
        Me.Radiofax2.Size = New System.Drawing.Size(72, 29)
        Me.Radiofax2.TabIndex = 1
        Me.Radiofax2.Text = "fax"
        Me.Radiofax2.UseVisualStyleBackColor = False
        '
        'Radiotel2
        '
        Me.Radiotel2.AutoSize = True
        Me.Radiotel2.BackColor = System.Drawing.Color.LightBlue
        Me.Radiotel2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Radiotel2.Location = New System.Drawing.Point(476, 6)
        Me.Radiotel2.Margin = New System.Windows.Forms.Padding(4)
        Me.Radiotel2.Name = "Radiotel2"
        Me.Radiotel2.Size = New System.Drawing.Size(66, 29)
        Me.Radiotel2.TabIndex = 0
        Me.Radiotel2.Text = "tel"
        Me.Radiotel2.UseVisualStyleBackColor = False
        '
        'btn2access
        '
        Me.btn2access.Location = New System.Drawing.Point(1448, 196)
        Me.btn2access.Margin = New System.Windows.Forms.Padding(4)
        Me.btn2access.Name = "btn2access"
        Me.btn2access.Size = New System.Drawing.Size(280, 46)
        Me.btn2access.TabIndex = 34
        Me.btn2access.Text = "export vers base principale"
        Me.btn2access.UseVisualStyleBackColor = True
        Me.btn2access.Visible = False
        '
        'btn_supprdecoches
        '
        Me.btn_supprdecoches.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_supprdecoches.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btn_supprdecoches.Location = New System.Drawing.Point(316, 146)
        Me.btn_supprdecoches.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_supprdecoches.Name = "btn_supprdecoches"
        Me.btn_supprdecoches.Size = New System.Drawing.Size(218, 44)
        Me.btn_supprdecoches.TabIndex = 33
        Me.btn_supprdecoches.Text = "Suppr. décochés"
        Me.ToolTip1.SetToolTip(Me.btn_supprdecoches, "Enlève les enregistrements de la grille sans les supprimer définitivement")
        Me.btn_supprdecoches.UseVisualStyleBackColor = False
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.SkyBlue
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel6.Controls.Add(Me.Txtcontenu)
        Me.Panel6.Controls.Add(Me.cmbchoice)
        Me.Panel6.Controls.Add(Me.btn_decocher)
        Me.Panel6.Controls.Add(Me.btn_cocher)
        Me.Panel6.Controls.Add(Me.cmbchamps)
        Me.Panel6.Location = New System.Drawing.Point(716, 12)
        Me.Panel6.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(368, 158)
        Me.Panel6.TabIndex = 32
        '
        'Txtcontenu
        '
        Me.Txtcontenu.Location = New System.Drawing.Point(212, 104)
        Me.Txtcontenu.Margin = New System.Windows.Forms.Padding(4)
        Me.Txtcontenu.Name = "Txtcontenu"
        Me.Txtcontenu.Size = New System.Drawing.Size(140, 31)
        Me.Txtcontenu.TabIndex = 36
        '
        'cmbchoice
        '
        Me.cmbchoice.FormattingEnabled = True
        Me.cmbchoice.Items.AddRange(New Object() {"contenant", "commencant par"})
        Me.cmbchoice.Location = New System.Drawing.Point(8, 102)
        Me.cmbchoice.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbchoice.Name = "cmbchoice"
        Me.cmbchoice.Size = New System.Drawing.Size(182, 33)
        Me.cmbchoice.TabIndex = 35
        Me.cmbchoice.Text = "contenant"
        '
        'btn_decocher
        '
        Me.btn_decocher.Location = New System.Drawing.Point(204, 8)
        Me.btn_decocher.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_decocher.Name = "btn_decocher"
        Me.btn_decocher.Size = New System.Drawing.Size(148, 38)
        Me.btn_decocher.TabIndex = 34
        Me.btn_decocher.Text = "decocher"
        Me.btn_decocher.UseVisualStyleBackColor = True
        '
        'btn_cocher
        '
        Me.btn_cocher.Location = New System.Drawing.Point(40, 6)
        Me.btn_cocher.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_cocher.Name = "btn_cocher"
        Me.btn_cocher.Size = New System.Drawing.Size(124, 40)
        Me.btn_cocher.TabIndex = 32
        Me.btn_cocher.Text = "cocher"
        Me.btn_cocher.UseVisualStyleBackColor = True
        '
        'cmbchamps
        '
        Me.cmbchamps.FormattingEnabled = True
        Me.cmbchamps.Location = New System.Drawing.Point(100, 54)
        Me.cmbchamps.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbchamps.Name = "cmbchamps"
        Me.cmbchamps.Size = New System.Drawing.Size(200, 33)
        Me.cmbchamps.TabIndex = 31
        '
        'btn_rien
        '
        Me.btn_rien.Location = New System.Drawing.Point(316, 56)
        Me.btn_rien.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_rien.Name = "btn_rien"
        Me.btn_rien.Size = New System.Drawing.Size(180, 38)
        Me.btn_rien.TabIndex = 30
        Me.btn_rien.Text = "Tout décocher"
        Me.btn_rien.UseVisualStyleBackColor = True
        '
        'btn_tout
        '
        Me.btn_tout.Location = New System.Drawing.Point(316, 12)
        Me.btn_tout.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_tout.Name = "btn_tout"
        Me.btn_tout.Size = New System.Drawing.Size(180, 37)
        Me.btn_tout.TabIndex = 29
        Me.btn_tout.Text = "Tout cocher"
        Me.btn_tout.UseVisualStyleBackColor = True
        '
        'btn_export2
        '
        Me.btn_export2.BackColor = System.Drawing.Color.PaleGreen
        Me.btn_export2.Location = New System.Drawing.Point(22, 90)
        Me.btn_export2.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_export2.Name = "btn_export2"
        Me.btn_export2.Size = New System.Drawing.Size(286, 48)
        Me.btn_export2.TabIndex = 27
        Me.btn_export2.Text = "Exporter texte (csv ou txt)"
        Me.btn_export2.UseVisualStyleBackColor = False
        '
        'btn_csv_to_access
        '
        Me.btn_csv_to_access.BackColor = System.Drawing.Color.LightSkyBlue
        Me.btn_csv_to_access.Location = New System.Drawing.Point(22, 12)
        Me.btn_csv_to_access.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_csv_to_access.Name = "btn_csv_to_access"
        Me.btn_csv_to_access.Size = New System.Drawing.Size(132, 44)
        Me.btn_csv_to_access.TabIndex = 1
        Me.btn_csv_to_access.Text = "capture"
        Me.ToolTip1.SetToolTip(Me.btn_csv_to_access, "afficher la dernière capture")
        Me.btn_csv_to_access.UseVisualStyleBackColor = False
        '
        'ContactGrid
        '
        Me.ContactGrid.AllowUserToAddRows = False
        Me.ContactGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ActiveCaptionText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ContactGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.ContactGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ContactGrid.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ContactGrid.Location = New System.Drawing.Point(22, 265)
        Me.ContactGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.ContactGrid.MultiSelect = False
        Me.ContactGrid.Name = "DGV"
        Me.ContactGrid.RowTemplate.Height = 24
        Me.ContactGrid.Size = New System.Drawing.Size(2132, 946)
        Me.ContactGrid.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.PaleTurquoise
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel5.Controls.Add(Me.Label3)
        Me.Panel5.Controls.Add(Me.TextBox1)
        Me.Panel5.Controls.Add(Me.Numdelay)
        Me.Panel5.Controls.Add(Me.btnpagespro)
        Me.Panel5.Controls.Add(Me.emailsuppl)
        Me.Panel5.Controls.Add(Me.btnarreter)
        Me.Panel5.Location = New System.Drawing.Point(1094, 12)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(700, 158)
        Me.Panel5.TabIndex = 24
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Enabled = False
        Me.Label3.Location = New System.Drawing.Point(506, 60)
        Me.Label3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 25)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "délai"
        '
        'TextBox1
        '
        Me.TextBox1.Enabled = False
        Me.TextBox1.Location = New System.Drawing.Point(638, 54)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(38, 31)
        Me.TextBox1.TabIndex = 38
        '
        'Numdelay
        '
        Me.Numdelay.Enabled = False
        Me.Numdelay.Location = New System.Drawing.Point(574, 56)
        Me.Numdelay.Margin = New System.Windows.Forms.Padding(4)
        Me.Numdelay.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Numdelay.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.Numdelay.Name = "Numdelay"
        Me.Numdelay.Size = New System.Drawing.Size(56, 31)
        Me.Numdelay.TabIndex = 36
        Me.ToolTip1.SetToolTip(Me.Numdelay, "temps maxi de scrutage des sites")
        Me.Numdelay.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'btnpagespro
        '
        Me.btnpagespro.Location = New System.Drawing.Point(20, 10)
        Me.btnpagespro.Margin = New System.Windows.Forms.Padding(4)
        Me.btnpagespro.Name = "btnpagespro"
        Me.btnpagespro.Size = New System.Drawing.Size(316, 38)
        Me.btnpagespro.TabIndex = 2
        Me.btnpagespro.Text = "1: collecte infos Financ. et Jurid"
        Me.btnpagespro.UseVisualStyleBackColor = True
        '
        'emailsuppl
        '
        Me.emailsuppl.Location = New System.Drawing.Point(20, 56)
        Me.emailsuppl.Margin = New System.Windows.Forms.Padding(4)
        Me.emailsuppl.Name = "emailsuppl"
        Me.emailsuppl.Size = New System.Drawing.Size(316, 37)
        Me.emailsuppl.TabIndex = 35
        Me.emailsuppl.Text = "2: collecte emails suppl."
        Me.ToolTip1.SetToolTip(Me.emailsuppl, "Respectez l'ordre 1 puis 2 pour plus de résultats")
        Me.emailsuppl.UseVisualStyleBackColor = True
        '
        'btnarreter
        '
        Me.btnarreter.BackColor = System.Drawing.Color.MistyRose
        Me.btnarreter.Enabled = False
        Me.btnarreter.Location = New System.Drawing.Point(350, 98)
        Me.btnarreter.Margin = New System.Windows.Forms.Padding(4)
        Me.btnarreter.Name = "btnarreter"
        Me.btnarreter.Size = New System.Drawing.Size(172, 46)
        Me.btnarreter.TabIndex = 25
        Me.btnarreter.Text = "Stop sondage"
        Me.ToolTip1.SetToolTip(Me.btnarreter, "Stoppe la recherche en cours de mails supplémentaires ou la collecte de données " &
        "juridiques et financières")
        Me.btnarreter.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(692, 0)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(400, 42)
        Me.ProgressBar1.TabIndex = 9
        Me.ProgressBar1.Visible = False
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(1100, 35)
        Me.WebBrowser1.Margin = New System.Windows.Forms.Padding(4)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(30, 31)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(80, 48)
        Me.WebBrowser1.TabIndex = 43
        Me.WebBrowser1.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label8.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(10, 44)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(250, 37)
        Me.Label8.TabIndex = 45
        Me.Label8.Text = "Patientez svp..."
        Me.Label8.Visible = False
        '
        'imgmailing
        '
        Me.imgmailing.Image = Global.ZENBENO.My.Resources.Resources.email_pc003
        Me.imgmailing.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.imgmailing.InitialImage = Global.ZENBENO.My.Resources.Resources.email_pc003
        Me.imgmailing.Location = New System.Drawing.Point(1192, 40)
        Me.imgmailing.Margin = New System.Windows.Forms.Padding(4)
        Me.imgmailing.Name = "imgmailing"
        Me.imgmailing.Size = New System.Drawing.Size(164, 62)
        Me.imgmailing.TabIndex = 42
        Me.imgmailing.TabStop = False
        Me.imgmailing.Visible = False
        '
        'list1
        '
        Me.list1.FormattingEnabled = True
        Me.list1.ItemHeight = 25
        Me.list1.Location = New System.Drawing.Point(1364, 19)
        Me.list1.Margin = New System.Windows.Forms.Padding(4)
        Me.list1.Name = "list1"
        Me.list1.Size = New System.Drawing.Size(500, 104)
        Me.list1.TabIndex = 46
        Me.list1.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FichierToolStripMenuItem, Me.AideToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(8, 4, 0, 4)
        Me.MenuStrip1.Size = New System.Drawing.Size(2186, 44)
        Me.MenuStrip1.TabIndex = 47
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FichierToolStripMenuItem
        '
        Me.FichierToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QuitterToolStripMenuItem})
        Me.FichierToolStripMenuItem.Name = "FichierToolStripMenuItem"
        Me.FichierToolStripMenuItem.Size = New System.Drawing.Size(97, 36)
        Me.FichierToolStripMenuItem.Text = "Fichier"
        '
        'QuitterToolStripMenuItem
        '
        Me.QuitterToolStripMenuItem.Name = "QuitterToolStripMenuItem"
        Me.QuitterToolStripMenuItem.Size = New System.Drawing.Size(189, 38)
        Me.QuitterToolStripMenuItem.Text = "Fermer"
        '
        'AideToolStripMenuItem
        '
        Me.AideToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExporterToolStripMenuItem})
        Me.AideToolStripMenuItem.Name = "AideToolStripMenuItem"
        Me.AideToolStripMenuItem.Size = New System.Drawing.Size(75, 36)
        Me.AideToolStripMenuItem.Text = "Aide"
        '
        'ExporterToolStripMenuItem
        '
        Me.ExporterToolStripMenuItem.Name = "ExporterToolStripMenuItem"
        Me.ExporterToolStripMenuItem.Size = New System.Drawing.Size(202, 38)
        Me.ExporterToolStripMenuItem.Text = "Exporter"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(544, 52)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(520, 50)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "recherche Pages Pro/Manageo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Testez sur une recherche abattoirs département 01..."
        Me.Label2.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'WB111
        '
        Me.WB111.Location = New System.Drawing.Point(2042, 52)
        Me.WB111.Margin = New System.Windows.Forms.Padding(6)
        Me.WB111.MinimumSize = New System.Drawing.Size(40, 38)
        Me.WB111.Name = "WB111"
        Me.WB111.Size = New System.Drawing.Size(90, 73)
        Me.WB111.TabIndex = 48
        '
        'bases
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightBlue
        Me.ClientSize = New System.Drawing.Size(2186, 1394)
        Me.Controls.Add(Me.WB111)
        Me.Controls.Add(Me.list1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.imgmailing)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.TabControl1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "bases"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "bases"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        CType(Me.ContactGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.Numdelay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgmailing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
