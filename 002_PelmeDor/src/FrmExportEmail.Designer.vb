<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmExportEmail
    Inherits PelmeDor.FrmTemp

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim componentResourceManager As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmExportEmail))
        Me.LVKontakt = New System.Windows.Forms.ListView()
        Me.CHECK = New System.Windows.Forms.ColumnHeader()
        Me.EMAIL = New System.Windows.Forms.ColumnHeader()
        Me.EXIST_FIRMA_ID = New System.Windows.Forms.ColumnHeader()
        Me.EXIST_PERS_ID = New System.Windows.Forms.ColumnHeader()
        Me.EXIST_PERS_JMENO_PRIJMENI = New System.Windows.Forms.ColumnHeader()
        Me.NEW_FIRMA_ID = New System.Windows.Forms.ColumnHeader()
        Me.NEW_PERS_JMENO = New System.Windows.Forms.ColumnHeader()
        Me.NEW_PERS_PRIJMENI = New System.Windows.Forms.ColumnHeader()
        Me.NEW_PERS_TITUL = New System.Windows.Forms.ColumnHeader()
        Me.NEW_TELEFON = New System.Windows.Forms.ColumnHeader()
        Me.LabelBRADATOPath = New System.Windows.Forms.Label()
        Me.lvAttach = New System.Windows.Forms.ListView()
        Me.ilAttach = New System.Windows.Forms.ImageList(Me.components)
        Me.TabBottom = New System.Windows.Forms.TabControl()
        Me.TabBottomPage1 = New System.Windows.Forms.TabPage()
        Me.TabBottomPage2 = New System.Windows.Forms.TabPage()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ComboMAkce = New System.Windows.Forms.ComboBox()
        Me.CheckBoxZakazka = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ChBoxSaveAttach = New System.Windows.Forms.CheckBox()
        Me.ChBoxSaveHtml = New System.Windows.Forms.CheckBox()
        Me.ChBoxSaveHeader = New System.Windows.Forms.CheckBox()
        Me.ChBoxFiltrBlaskListText = New System.Windows.Forms.CheckBox()
        Me.ChBoxManagCompress = New System.Windows.Forms.CheckBox()
        Me.ChIgnorDupl = New System.Windows.Forms.CheckBox()
        Me.CmdSaveAttachConfig = New System.Windows.Forms.Button()
        Me.LbDupl = New System.Windows.Forms.Label()
        Me.ButtonExport = New System.Windows.Forms.Button()
        Me.TabRight = New System.Windows.Forms.TabControl()
        Me.TabRight1 = New System.Windows.Forms.TabPage()
        Me.ComboZakazkaID = New ComboBoxMultiColums.ComboBoxMultiColums()
        Me.TxNewTelefon = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ComboOblastID = New ComboBoxMultiColums.ComboBoxMultiColums()
        Me.ChBoxFLAGREAD = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TxNewPersTitul = New System.Windows.Forms.TextBox()
        Me.TxNewPersPrijmeni = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TxNewPersJmeno = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxNewFirmaID = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboExistPers = New System.Windows.Forms.ComboBox()
        Me.ComboExistFirmaID = New System.Windows.Forms.ComboBox()
        Me.TabRight2 = New System.Windows.Forms.TabPage()
        Me.TxMailSubject = New System.Windows.Forms.TextBox()
        Me.TxMailBody = New System.Windows.Forms.TextBox()
        Me.ToolStripMenuItemOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripAttach = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemDeSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.LBSaveAttachPath = New System.Windows.Forms.Label()
        Me.ChBoxManagCompressOdstavce = New System.Windows.Forms.CheckBox()
        Me.LabelINOUT = New System.Windows.Forms.Label()
        Me.ToolTipGeneral = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonOthers = New System.Windows.Forms.Button()
        Me.ContextMenuDoklady = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuDoklady_Nabidka = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuDoklady_PObj = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabBottom.SuspendLayout()
        Me.TabBottomPage1.SuspendLayout()
        Me.TabBottomPage2.SuspendLayout()
        Me.TabRight.SuspendLayout()
        Me.TabRight1.SuspendLayout()
        Me.TabRight2.SuspendLayout()
        Me.ContextMenuStripAttach.SuspendLayout()
        Me.ContextMenuDoklady.SuspendLayout()
        Me.SuspendLayout()
        '
        'LVKontakt
        '
        Me.LVKontakt.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.LVKontakt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LVKontakt.CheckBoxes = True
        Me.LVKontakt.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CHECK, Me.EMAIL, Me.EXIST_FIRMA_ID, Me.EXIST_PERS_ID, Me.EXIST_PERS_JMENO_PRIJMENI, Me.NEW_FIRMA_ID, Me.NEW_PERS_JMENO, Me.NEW_PERS_PRIJMENI, Me.NEW_PERS_TITUL, Me.NEW_TELEFON})
        Me.LVKontakt.FullRowSelect = True
        Me.LVKontakt.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LVKontakt.HideSelection = False
        Me.LVKontakt.Location = New System.Drawing.Point(10, 33)
        Me.LVKontakt.Name = "LVKontakt"
        Me.LVKontakt.Size = New System.Drawing.Size(332, 100)
        Me.LVKontakt.TabIndex = 27
        Me.LVKontakt.TabStop = False
        Me.LVKontakt.UseCompatibleStateImageBehavior = False
        Me.LVKontakt.View = System.Windows.Forms.View.Details
        '
        'CHECK
        '
        Me.CHECK.Text = ""
        Me.CHECK.Width = 20
        '
        'EMAIL
        '
        Me.EMAIL.Text = "e-mail"
        Me.EMAIL.Width = 300
        '
        'EXIST_FIRMA_ID
        '
        Me.EXIST_FIRMA_ID.Text = "EFid"
        Me.EXIST_FIRMA_ID.Width = 100
        '
        'EXIST_PERS_ID
        '
        Me.EXIST_PERS_ID.Text = "EPid"
        Me.EXIST_PERS_ID.Width = 30
        '
        'EXIST_PERS_JMENO_PRIJMENI
        '
        Me.EXIST_PERS_JMENO_PRIJMENI.Text = "EPJP"
        Me.EXIST_PERS_JMENO_PRIJMENI.Width = 100
        '
        'NEW_FIRMA_ID
        '
        Me.NEW_FIRMA_ID.Text = "NF"
        '
        'NEW_PERS_JMENO
        '
        Me.NEW_PERS_JMENO.Text = "NPJ"
        '
        'NEW_PERS_PRIJMENI
        '
        Me.NEW_PERS_PRIJMENI.Text = "NPP"
        '
        'NEW_PERS_TITUL
        '
        Me.NEW_PERS_TITUL.Text = "NPT"
        Me.NEW_PERS_TITUL.Width = 20
        '
        'NEW_TELEFON
        '
        Me.NEW_TELEFON.Text = "NT"
        '
        'LabelBRADATOPath
        '
        Me.LabelBRADATOPath.BackColor = System.Drawing.Color.Gainsboro
        Me.LabelBRADATOPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelBRADATOPath.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LabelBRADATOPath.ForeColor = System.Drawing.Color.Black
        Me.LabelBRADATOPath.Location = New System.Drawing.Point(0, 587)
        Me.LabelBRADATOPath.Name = "LabelBRADATOPath"
        Me.LabelBRADATOPath.Padding = New System.Windows.Forms.Padding(10, 1, 0, 0)
        Me.LabelBRADATOPath.Size = New System.Drawing.Size(903, 19)
        Me.LabelBRADATOPath.TabIndex = 28
        Me.LabelBRADATOPath.Text = "c:\"
        '
        'lvAttach
        '
        Me.lvAttach.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvAttach.CheckBoxes = True
        Me.lvAttach.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvAttach.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvAttach.HideSelection = False
        Me.lvAttach.LabelWrap = False
        Me.lvAttach.LargeImageList = Me.ilAttach
        Me.lvAttach.Location = New System.Drawing.Point(3, 3)
        Me.lvAttach.MultiSelect = False
        Me.lvAttach.Name = "lvAttach"
        Me.lvAttach.Size = New System.Drawing.Size(883, 103)
        Me.lvAttach.TabIndex = 0
        Me.lvAttach.UseCompatibleStateImageBehavior = False
        '
        'ilAttach
        '
        Me.ilAttach.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ilAttach.ImageSize = New System.Drawing.Size(50, 50)
        Me.ilAttach.TransparentColor = System.Drawing.Color.WhiteSmoke
        '
        'TabBottom
        '
        Me.TabBottom.Controls.Add(Me.TabBottomPage1)
        Me.TabBottom.Controls.Add(Me.TabBottomPage2)
        Me.TabBottom.Location = New System.Drawing.Point(3, 450)
        Me.TabBottom.Name = "TabBottom"
        Me.TabBottom.SelectedIndex = 0
        Me.TabBottom.Size = New System.Drawing.Size(897, 135)
        Me.TabBottom.TabIndex = 30
        Me.TabBottom.TabStop = False
        '
        'TabBottomPage1
        '
        Me.TabBottomPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TabBottomPage1.Controls.Add(Me.lvAttach)
        Me.TabBottomPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabBottomPage1.Name = "TabBottomPage1"
        Me.TabBottomPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabBottomPage1.Size = New System.Drawing.Size(889, 109)
        Me.TabBottomPage1.TabIndex = 0
        Me.TabBottomPage1.Text = "Přílohy"
        '
        'TabBottomPage2
        '
        Me.TabBottomPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TabBottomPage2.Controls.Add(Me.Label12)
        Me.TabBottomPage2.Controls.Add(Me.ComboMAkce)
        Me.TabBottomPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabBottomPage2.Name = "TabBottomPage2"
        Me.TabBottomPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabBottomPage2.Size = New System.Drawing.Size(889, 109)
        Me.TabBottomPage2.TabIndex = 1
        Me.TabBottomPage2.Text = "Speciality"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(31, 23)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(46, 13)
        Me.Label12.TabIndex = 49
        Me.Label12.Text = "M. akce"
        '
        'ComboMAkce
        '
        Me.ComboMAkce.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboMAkce.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboMAkce.DropDownHeight = 120
        Me.ComboMAkce.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboMAkce.FormattingEnabled = True
        Me.ComboMAkce.IntegralHeight = False
        Me.ComboMAkce.ItemHeight = 13
        Me.ComboMAkce.Location = New System.Drawing.Point(125, 19)
        Me.ComboMAkce.Name = "ComboMAkce"
        Me.ComboMAkce.Size = New System.Drawing.Size(495, 21)
        Me.ComboMAkce.TabIndex = 48
        '
        'CheckBoxZakazka
        '
        Me.CheckBoxZakazka.AutoSize = True
        Me.CheckBoxZakazka.Location = New System.Drawing.Point(319, 340)
        Me.CheckBoxZakazka.Name = "CheckBoxZakazka"
        Me.CheckBoxZakazka.Size = New System.Drawing.Size(126, 17)
        Me.CheckBoxZakazka.TabIndex = 50
        Me.CheckBoxZakazka.Text = "Jen od existujíci firmy"
        Me.CheckBoxZakazka.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(40, 341)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(49, 13)
        Me.Label11.TabIndex = 47
        Me.Label11.Text = "Zakázka"
        '
        'ChBoxSaveAttach
        '
        Me.ChBoxSaveAttach.AutoSize = True
        Me.ChBoxSaveAttach.Location = New System.Drawing.Point(10, 419)
        Me.ChBoxSaveAttach.Name = "ChBoxSaveAttach"
        Me.ChBoxSaveAttach.Size = New System.Drawing.Size(89, 17)
        Me.ChBoxSaveAttach.TabIndex = 31
        Me.ChBoxSaveAttach.TabStop = False
        Me.ChBoxSaveAttach.Text = "Uložit přílohu"
        Me.ChBoxSaveAttach.UseVisualStyleBackColor = True
        '
        'ChBoxSaveHtml
        '
        Me.ChBoxSaveHtml.AutoSize = True
        Me.ChBoxSaveHtml.Location = New System.Drawing.Point(10, 288)
        Me.ChBoxSaveHtml.Name = "ChBoxSaveHtml"
        Me.ChBoxSaveHtml.Size = New System.Drawing.Size(94, 17)
        Me.ChBoxSaveHtml.TabIndex = 32
        Me.ChBoxSaveHtml.TabStop = False
        Me.ChBoxSaveHtml.Text = "Příloha HTML"
        Me.ToolTipGeneral.SetToolTip(Me.ChBoxSaveHtml, "Připojí tělo emailu jako HTML soubor k jednání.")
        Me.ChBoxSaveHtml.UseVisualStyleBackColor = True
        '
        'ChBoxSaveHeader
        '
        Me.ChBoxSaveHeader.AutoSize = True
        Me.ChBoxSaveHeader.Location = New System.Drawing.Point(10, 265)
        Me.ChBoxSaveHeader.Name = "ChBoxSaveHeader"
        Me.ChBoxSaveHeader.Size = New System.Drawing.Size(106, 17)
        Me.ChBoxSaveHeader.TabIndex = 33
        Me.ChBoxSaveHeader.TabStop = False
        Me.ChBoxSaveHeader.Text = "Přenést hlavičku"
        Me.ChBoxSaveHeader.UseVisualStyleBackColor = True
        '
        'ChBoxFiltrBlaskListText
        '
        Me.ChBoxFiltrBlaskListText.AutoSize = True
        Me.ChBoxFiltrBlaskListText.Location = New System.Drawing.Point(10, 311)
        Me.ChBoxFiltrBlaskListText.Name = "ChBoxFiltrBlaskListText"
        Me.ChBoxFiltrBlaskListText.Size = New System.Drawing.Size(134, 17)
        Me.ChBoxFiltrBlaskListText.TabIndex = 34
        Me.ChBoxFiltrBlaskListText.TabStop = False
        Me.ChBoxFiltrBlaskListText.Text = "Filtr nežádoucích textů"
        Me.ToolTipGeneral.SetToolTip(Me.ChBoxFiltrBlaskListText, "V BRADATO je možné nastavit nežádoucí texty které budou z těla emailu odstraněny.")
        Me.ChBoxFiltrBlaskListText.UseVisualStyleBackColor = True
        '
        'ChBoxManagCompress
        '
        Me.ChBoxManagCompress.AutoSize = True
        Me.ChBoxManagCompress.Location = New System.Drawing.Point(10, 334)
        Me.ChBoxManagCompress.Name = "ChBoxManagCompress"
        Me.ChBoxManagCompress.Size = New System.Drawing.Size(133, 17)
        Me.ChBoxManagCompress.TabIndex = 35
        Me.ChBoxManagCompress.TabStop = False
        Me.ChBoxManagCompress.Text = "Manažerská komprese"
        Me.ToolTipGeneral.SetToolTip(Me.ChBoxManagCompress, "Odstraní nadbytečné mezery a nové řádky")
        Me.ChBoxManagCompress.UseVisualStyleBackColor = True
        '
        'ChIgnorDupl
        '
        Me.ChIgnorDupl.AutoSize = True
        Me.ChIgnorDupl.Enabled = False
        Me.ChIgnorDupl.Location = New System.Drawing.Point(10, 392)
        Me.ChIgnorDupl.Name = "ChIgnorDupl"
        Me.ChIgnorDupl.Size = New System.Drawing.Size(113, 17)
        Me.ChIgnorDupl.TabIndex = 36
        Me.ChIgnorDupl.TabStop = False
        Me.ChIgnorDupl.Text = "Ignorovat duplicitu"
        Me.ToolTipGeneral.SetToolTip(Me.ChIgnorDupl, "[X] = email bude naimportován do BRADATO." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "[  ] = email bude v outlooku pouze označen jako importovaný.")
        Me.ChIgnorDupl.UseVisualStyleBackColor = True
        '
        'CmdSaveAttachConfig
        '
        Me.CmdSaveAttachConfig.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.CmdSaveAttachConfig.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdSaveAttachConfig.Location = New System.Drawing.Point(98, 415)
        Me.CmdSaveAttachConfig.Name = "CmdSaveAttachConfig"
        Me.CmdSaveAttachConfig.Size = New System.Drawing.Size(29, 23)
        Me.CmdSaveAttachConfig.TabIndex = 37
        Me.CmdSaveAttachConfig.TabStop = False
        Me.CmdSaveAttachConfig.Text = "..."
        Me.CmdSaveAttachConfig.UseVisualStyleBackColor = True
        '
        'LbDupl
        '
        Me.LbDupl.AutoSize = True
        Me.LbDupl.ForeColor = System.Drawing.Color.Red
        Me.LbDupl.Location = New System.Drawing.Point(129, 393)
        Me.LbDupl.Name = "LbDupl"
        Me.LbDupl.Size = New System.Drawing.Size(52, 13)
        Me.LbDupl.TabIndex = 38
        Me.LbDupl.Text = "Duplicitní"
        Me.LbDupl.Visible = False
        '
        'ButtonExport
        '
        Me.ButtonExport.Enabled = False
        Me.ButtonExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ButtonExport.Location = New System.Drawing.Point(244, 348)
        Me.ButtonExport.Name = "ButtonExport"
        Me.ButtonExport.Size = New System.Drawing.Size(89, 32)
        Me.ButtonExport.TabIndex = 39
        Me.ButtonExport.Text = "Jednání"
        Me.ButtonExport.UseVisualStyleBackColor = True
        '
        'TabRight
        '
        Me.TabRight.Controls.Add(Me.TabRight1)
        Me.TabRight.Controls.Add(Me.TabRight2)
        Me.TabRight.Location = New System.Drawing.Point(348, 33)
        Me.TabRight.Multiline = True
        Me.TabRight.Name = "TabRight"
        Me.TabRight.SelectedIndex = 0
        Me.TabRight.Size = New System.Drawing.Size(552, 437)
        Me.TabRight.TabIndex = 40
        Me.TabRight.TabStop = False
        '
        'TabRight1
        '
        Me.TabRight1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TabRight1.Controls.Add(Me.ComboZakazkaID)
        Me.TabRight1.Controls.Add(Me.TxNewTelefon)
        Me.TabRight1.Controls.Add(Me.Label15)
        Me.TabRight1.Controls.Add(Me.Label14)
        Me.TabRight1.Controls.Add(Me.ComboOblastID)
        Me.TabRight1.Controls.Add(Me.CheckBoxZakazka)
        Me.TabRight1.Controls.Add(Me.ChBoxFLAGREAD)
        Me.TabRight1.Controls.Add(Me.Label13)
        Me.TabRight1.Controls.Add(Me.Label9)
        Me.TabRight1.Controls.Add(Me.Label11)
        Me.TabRight1.Controls.Add(Me.Label8)
        Me.TabRight1.Controls.Add(Me.Label7)
        Me.TabRight1.Controls.Add(Me.TxNewPersTitul)
        Me.TabRight1.Controls.Add(Me.TxNewPersPrijmeni)
        Me.TabRight1.Controls.Add(Me.Label6)
        Me.TabRight1.Controls.Add(Me.TxNewPersJmeno)
        Me.TabRight1.Controls.Add(Me.Label5)
        Me.TabRight1.Controls.Add(Me.TxNewFirmaID)
        Me.TabRight1.Controls.Add(Me.Label4)
        Me.TabRight1.Controls.Add(Me.Label3)
        Me.TabRight1.Controls.Add(Me.Label2)
        Me.TabRight1.Controls.Add(Me.ComboExistPers)
        Me.TabRight1.Controls.Add(Me.ComboExistFirmaID)
        Me.TabRight1.Location = New System.Drawing.Point(4, 22)
        Me.TabRight1.Name = "TabRight1"
        Me.TabRight1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabRight1.Size = New System.Drawing.Size(544, 411)
        Me.TabRight1.TabIndex = 0
        Me.TabRight1.Text = "Hlavní"
        '
        'ComboZakazkaID
        '
        Me.ComboZakazkaID.AutoComplete = True
        Me.ComboZakazkaID.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboZakazkaID.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboZakazkaID.AutoDropdown = True
        Me.ComboZakazkaID.BackColorEven = System.Drawing.Color.White
        Me.ComboZakazkaID.BackColorOdd = System.Drawing.Color.White
        Me.ComboZakazkaID.ColumnNames = ""
        Me.ComboZakazkaID.ColumnWidthDefault = 75
        Me.ComboZakazkaID.ColumnWidths = ""
        Me.ComboZakazkaID.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ComboZakazkaID.DropDownHeight = 120
        Me.ComboZakazkaID.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboZakazkaID.FormattingEnabled = True
        Me.ComboZakazkaID.IntegralHeight = False
        Me.ComboZakazkaID.LinkedColumnIndex = 0
        Me.ComboZakazkaID.LinkedTextBox = Nothing
        Me.ComboZakazkaID.Location = New System.Drawing.Point(149, 338)
        Me.ComboZakazkaID.Name = "ComboZakazkaID"
        Me.ComboZakazkaID.Size = New System.Drawing.Size(164, 21)
        Me.ComboZakazkaID.TabIndex = 55
        '
        'TxNewTelefon
        '
        Me.TxNewTelefon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxNewTelefon.Location = New System.Drawing.Point(149, 260)
        Me.TxNewTelefon.Name = "TxNewTelefon"
        Me.TxNewTelefon.Size = New System.Drawing.Size(141, 20)
        Me.TxNewTelefon.TabIndex = 10
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(37, 262)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(43, 13)
        Me.Label15.TabIndex = 53
        Me.Label15.Text = "Telefon"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(40, 368)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(37, 13)
        Me.Label14.TabIndex = 52
        Me.Label14.Text = "Oblast"
        '
        'ComboOblastID
        '
        Me.ComboOblastID.AutoComplete = False
        Me.ComboOblastID.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboOblastID.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboOblastID.AutoDropdown = True
        Me.ComboOblastID.BackColorEven = System.Drawing.Color.White
        Me.ComboOblastID.BackColorOdd = System.Drawing.Color.White
        Me.ComboOblastID.ColumnNames = ""
        Me.ComboOblastID.ColumnWidthDefault = 75
        Me.ComboOblastID.ColumnWidths = ""
        Me.ComboOblastID.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ComboOblastID.DropDownHeight = 120
        Me.ComboOblastID.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboOblastID.FormattingEnabled = True
        Me.ComboOblastID.IntegralHeight = False
        Me.ComboOblastID.ItemHeight = 15
        Me.ComboOblastID.LinkedColumnIndex = 0
        Me.ComboOblastID.LinkedTextBox = Nothing
        Me.ComboOblastID.Location = New System.Drawing.Point(149, 365)
        Me.ComboOblastID.Name = "ComboOblastID"
        Me.ComboOblastID.Size = New System.Drawing.Size(164, 21)
        Me.ComboOblastID.TabIndex = 51
        '
        'ChBoxFLAGREAD
        '
        Me.ChBoxFLAGREAD.AutoSize = True
        Me.ChBoxFLAGREAD.Location = New System.Drawing.Point(40, 315)
        Me.ChBoxFLAGREAD.Name = "ChBoxFLAGREAD"
        Me.ChBoxFLAGREAD.Size = New System.Drawing.Size(44, 17)
        Me.ChBoxFLAGREAD.TabIndex = 10
        Me.ChBoxFLAGREAD.Text = "Četl"
        Me.ChBoxFLAGREAD.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label13.Location = New System.Drawing.Point(9, 290)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 13)
        Me.Label13.TabIndex = 15
        Me.Label13.Text = "Ostatní:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label9.Location = New System.Drawing.Point(9, 130)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(142, 13)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Nová firma nebo osoba:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label8.Location = New System.Drawing.Point(9, 21)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(143, 13)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Existující v RalriTix:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(37, 184)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(27, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Titul"
        '
        'TxNewPersTitul
        '
        Me.TxNewPersTitul.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxNewPersTitul.Location = New System.Drawing.Point(149, 182)
        Me.TxNewPersTitul.Name = "TxNewPersTitul"
        Me.TxNewPersTitul.Size = New System.Drawing.Size(47, 20)
        Me.TxNewPersTitul.TabIndex = 10
        Me.TxNewPersTitul.TabStop = False
        '
        'TxNewPersPrijmeni
        '
        Me.TxNewPersPrijmeni.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxNewPersPrijmeni.Location = New System.Drawing.Point(149, 234)
        Me.TxNewPersPrijmeni.Name = "TxNewPersPrijmeni"
        Me.TxNewPersPrijmeni.Size = New System.Drawing.Size(296, 20)
        Me.TxNewPersPrijmeni.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(37, 236)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Příjmení"
        '
        'TxNewPersJmeno
        '
        Me.TxNewPersJmeno.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxNewPersJmeno.Location = New System.Drawing.Point(149, 208)
        Me.TxNewPersJmeno.Name = "TxNewPersJmeno"
        Me.TxNewPersJmeno.Size = New System.Drawing.Size(296, 20)
        Me.TxNewPersJmeno.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(37, 210)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Jméno"
        '
        'TxNewFirmaID
        '
        Me.TxNewFirmaID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxNewFirmaID.Location = New System.Drawing.Point(149, 156)
        Me.TxNewFirmaID.Name = "TxNewFirmaID"
        Me.TxNewFirmaID.Size = New System.Drawing.Size(296, 20)
        Me.TxNewFirmaID.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(37, 158)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Firma"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(37, 77)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Osoba"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(37, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Firma"
        '
        'ComboExistPers
        '
        Me.ComboExistPers.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboExistPers.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboExistPers.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboExistPers.FormattingEnabled = True
        Me.ComboExistPers.Location = New System.Drawing.Point(149, 74)
        Me.ComboExistPers.Name = "ComboExistPers"
        Me.ComboExistPers.Size = New System.Drawing.Size(296, 21)
        Me.ComboExistPers.TabIndex = 1
        '
        'ComboExistFirmaID
        '
        Me.ComboExistFirmaID.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboExistFirmaID.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboExistFirmaID.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboExistFirmaID.FormattingEnabled = True
        Me.ComboExistFirmaID.Location = New System.Drawing.Point(149, 47)
        Me.ComboExistFirmaID.Name = "ComboExistFirmaID"
        Me.ComboExistFirmaID.Size = New System.Drawing.Size(296, 21)
        Me.ComboExistFirmaID.TabIndex = 0
        '
        'TabRight2
        '
        Me.TabRight2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TabRight2.Controls.Add(Me.TxMailSubject)
        Me.TabRight2.Controls.Add(Me.TxMailBody)
        Me.TabRight2.Location = New System.Drawing.Point(4, 22)
        Me.TabRight2.Name = "TabRight2"
        Me.TabRight2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabRight2.Size = New System.Drawing.Size(544, 411)
        Me.TabRight2.TabIndex = 1
        Me.TabRight2.Text = "Editace předmětu a těla e-mailu"
        '
        'TxMailSubject
        '
        Me.TxMailSubject.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxMailSubject.Dock = System.Windows.Forms.DockStyle.Top
        Me.TxMailSubject.Location = New System.Drawing.Point(3, 3)
        Me.TxMailSubject.Name = "TxMailSubject"
        Me.TxMailSubject.Size = New System.Drawing.Size(538, 20)
        Me.TxMailSubject.TabIndex = 31
        Me.TxMailSubject.TabStop = False
        '
        'TxMailBody
        '
        Me.TxMailBody.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxMailBody.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TxMailBody.Location = New System.Drawing.Point(3, 30)
        Me.TxMailBody.Multiline = True
        Me.TxMailBody.Name = "TxMailBody"
        Me.TxMailBody.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxMailBody.Size = New System.Drawing.Size(538, 378)
        Me.TxMailBody.TabIndex = 30
        Me.TxMailBody.TabStop = False
        '
        'ToolStripMenuItemOpen
        '
        Me.ToolStripMenuItemOpen.Name = "ToolStripMenuItemOpen"
        Me.ToolStripMenuItemOpen.Size = New System.Drawing.Size(134, 22)
        Me.ToolStripMenuItemOpen.Text = "Otevřít"
        '
        'ContextMenuStripAttach
        '
        Me.ContextMenuStripAttach.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemOpen, Me.ToolStripSeparator1, Me.ToolStripMenuItemSelectAll, Me.ToolStripMenuItemDeSelectAll})
        Me.ContextMenuStripAttach.Name = "ContextMenuStripAttach"
        Me.ContextMenuStripAttach.Size = New System.Drawing.Size(135, 76)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(131, 6)
        '
        'ToolStripMenuItemSelectAll
        '
        Me.ToolStripMenuItemSelectAll.Name = "ToolStripMenuItemSelectAll"
        Me.ToolStripMenuItemSelectAll.Size = New System.Drawing.Size(134, 22)
        Me.ToolStripMenuItemSelectAll.Text = "Označ vše"
        '
        'ToolStripMenuItemDeSelectAll
        '
        Me.ToolStripMenuItemDeSelectAll.Name = "ToolStripMenuItemDeSelectAll"
        Me.ToolStripMenuItemDeSelectAll.Size = New System.Drawing.Size(134, 22)
        Me.ToolStripMenuItemDeSelectAll.Text = "Odznač vše"
        '
        'LBSaveAttachPath
        '
        Me.LBSaveAttachPath.AutoEllipsis = True
        Me.LBSaveAttachPath.Location = New System.Drawing.Point(130, 420)
        Me.LBSaveAttachPath.Name = "LBSaveAttachPath"
        Me.LBSaveAttachPath.Size = New System.Drawing.Size(210, 13)
        Me.LBSaveAttachPath.TabIndex = 41
        Me.LBSaveAttachPath.Text = "..."
        Me.ToolTipGeneral.SetToolTip(Me.LBSaveAttachPath, "Je li text zobrazen červeně - Vybrali jste cestu, která neodpovídá vašemu Kořenové" &
        "mu adresáři !" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Vámi uložené přílohy tak nemusí být dostupné pro ostatní uživatele !")
        '
        'ChBoxManagCompressOdstavce
        '
        Me.ChBoxManagCompressOdstavce.AutoSize = True
        Me.ChBoxManagCompressOdstavce.Enabled = False
        Me.ChBoxManagCompressOdstavce.Location = New System.Drawing.Point(27, 357)
        Me.ChBoxManagCompressOdstavce.Name = "ChBoxManagCompressOdstavce"
        Me.ChBoxManagCompressOdstavce.Size = New System.Drawing.Size(118, 17)
        Me.ChBoxManagCompressOdstavce.TabIndex = 42
        Me.ChBoxManagCompressOdstavce.TabStop = False
        Me.ChBoxManagCompressOdstavce.Text = "ponechat odstavce"
        Me.ChBoxManagCompressOdstavce.UseVisualStyleBackColor = True
        '
        'LabelINOUT
        '
        Me.LabelINOUT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelINOUT.ForeColor = System.Drawing.Color.LightGray
        Me.LabelINOUT.Location = New System.Drawing.Point(277, 136)
        Me.LabelINOUT.Name = "LabelINOUT"
        Me.LabelINOUT.Size = New System.Drawing.Size(65, 14)
        Me.LabelINOUT.TabIndex = 43
        Me.LabelINOUT.Text = "..."
        Me.LabelINOUT.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolTipGeneral
        '
        Me.ToolTipGeneral.IsBalloon = True
        Me.ToolTipGeneral.UseAnimation = False
        Me.ToolTipGeneral.UseFading = False
        '
        'ButtonOthers
        '
        Me.ButtonOthers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ButtonOthers.Location = New System.Drawing.Point(253, 386)
        Me.ButtonOthers.Name = "ButtonOthers"
        Me.ButtonOthers.Size = New System.Drawing.Size(80, 26)
        Me.ButtonOthers.TabIndex = 45
        Me.ButtonOthers.Text = "Doklad"
        Me.ButtonOthers.UseVisualStyleBackColor = True
        '
        'ContextMenuDoklady
        '
        Me.ContextMenuDoklady.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextMenuDoklady_Nabidka, Me.ContextMenuDoklady_PObj})
        Me.ContextMenuDoklady.Name = "ContextMenuDoklady"
        Me.ContextMenuDoklady.Size = New System.Drawing.Size(172, 48)
        '
        'ContextMenuDoklady_Nabidka
        '
        Me.ContextMenuDoklady_Nabidka.Name = "ContextMenuDoklady_Nabidka"
        Me.ContextMenuDoklady_Nabidka.Size = New System.Drawing.Size(171, 22)
        Me.ContextMenuDoklady_Nabidka.Text = "Nabídka"
        '
        'ContextMenuDoklady_PObj
        '
        Me.ContextMenuDoklady_PObj.Name = "ContextMenuDoklady_PObj"
        Me.ContextMenuDoklady_PObj.Size = New System.Drawing.Size(171, 22)
        Me.ContextMenuDoklady_PObj.Text = "Přijatá objednávka"
        '
        'FrmExportEmail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(903, 606)
        Me.ControlBox = False
        Me.Controls.Add(Me.ButtonOthers)
        Me.Controls.Add(Me.LabelINOUT)
        Me.Controls.Add(Me.ChBoxManagCompressOdstavce)
        Me.Controls.Add(Me.LBSaveAttachPath)
        Me.Controls.Add(Me.LVKontakt)
        Me.Controls.Add(Me.ButtonExport)
        Me.Controls.Add(Me.TabRight)
        Me.Controls.Add(Me.LbDupl)
        Me.Controls.Add(Me.CmdSaveAttachConfig)
        Me.Controls.Add(Me.ChIgnorDupl)
        Me.Controls.Add(Me.ChBoxManagCompress)
        Me.Controls.Add(Me.ChBoxFiltrBlaskListText)
        Me.Controls.Add(Me.ChBoxSaveHeader)
        Me.Controls.Add(Me.ChBoxSaveHtml)
        Me.Controls.Add(Me.ChBoxSaveAttach)
        Me.Controls.Add(Me.TabBottom)
        Me.Controls.Add(Me.LabelBRADATOPath)
        Me.Icon = CType(componentResourceManager.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmExportEmail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BRADATO Mail Icon - Export e-mailu"
        Me.Controls.SetChildIndex(Me.LabelBRADATOPath, 0)
        Me.Controls.SetChildIndex(Me.TabBottom, 0)
        Me.Controls.SetChildIndex(Me.ChBoxSaveAttach, 0)
        Me.Controls.SetChildIndex(Me.ChBoxSaveHtml, 0)
        Me.Controls.SetChildIndex(Me.ChBoxSaveHeader, 0)
        Me.Controls.SetChildIndex(Me.ChBoxFiltrBlaskListText, 0)
        Me.Controls.SetChildIndex(Me.ChBoxManagCompress, 0)
        Me.Controls.SetChildIndex(Me.ChIgnorDupl, 0)
        Me.Controls.SetChildIndex(Me.CmdSaveAttachConfig, 0)
        Me.Controls.SetChildIndex(Me.LbDupl, 0)
        Me.Controls.SetChildIndex(Me.TabRight, 0)
        Me.Controls.SetChildIndex(Me.ButtonExport, 0)
        Me.Controls.SetChildIndex(Me.LVKontakt, 0)
        Me.Controls.SetChildIndex(Me.LBSaveAttachPath, 0)
        Me.Controls.SetChildIndex(Me.ChBoxManagCompressOdstavce, 0)
        Me.Controls.SetChildIndex(Me.LabelINOUT, 0)
        Me.Controls.SetChildIndex(Me.ButtonOthers, 0)
        Me.TabBottom.ResumeLayout(False)
        Me.TabBottomPage1.ResumeLayout(False)
        Me.TabBottomPage2.ResumeLayout(False)
        Me.TabBottomPage2.PerformLayout()
        Me.TabRight.ResumeLayout(False)
        Me.TabRight1.ResumeLayout(False)
        Me.TabRight1.PerformLayout()
        Me.TabRight2.ResumeLayout(False)
        Me.TabRight2.PerformLayout()
        Me.ContextMenuStripAttach.ResumeLayout(False)
        Me.ContextMenuDoklady.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LVKontakt As ListView
    Friend WithEvents CHECK As ColumnHeader
    Friend WithEvents LabelBRADATOPath As Label
    Friend WithEvents EMAIL As ColumnHeader
    Friend WithEvents EXIST_FIRMA_ID As ColumnHeader
    Friend WithEvents EXIST_PERS_ID As ColumnHeader
    Friend WithEvents NEW_FIRMA_ID As ColumnHeader
    Friend WithEvents NEW_PERS_JMENO As ColumnHeader
    Friend WithEvents NEW_PERS_PRIJMENI As ColumnHeader
    Friend WithEvents lvAttach As ListView
    Friend WithEvents TabBottom As TabControl
    Friend WithEvents TabBottomPage1 As TabPage
    Friend WithEvents TabBottomPage2 As TabPage
    Friend WithEvents ChBoxSaveAttach As CheckBox
    Friend WithEvents ChBoxSaveHtml As CheckBox
    Friend WithEvents ChBoxSaveHeader As CheckBox
    Friend WithEvents ChBoxFiltrBlaskListText As CheckBox
    Friend WithEvents ChBoxManagCompress As CheckBox
    Friend WithEvents ChIgnorDupl As CheckBox
    Friend WithEvents CmdSaveAttachConfig As Button
    Friend WithEvents LbDupl As Label
    Friend WithEvents ButtonExport As Button
    Friend WithEvents TabRight As TabControl
    Friend WithEvents TabRight1 As TabPage
    Friend WithEvents TabRight2 As TabPage
    Friend WithEvents TxMailBody As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents TxNewPersTitul As TextBox
    Friend WithEvents TxNewPersPrijmeni As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TxNewPersJmeno As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TxNewFirmaID As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents ComboExistPers As ComboBox
    Friend WithEvents ComboExistFirmaID As ComboBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents ContextMenuStripAttach As ContextMenuStrip
    Friend WithEvents ToolStripMenuItemOpen As ToolStripMenuItem
    Friend WithEvents EXIST_PERS_JMENO_PRIJMENI As ColumnHeader
    Friend WithEvents NEW_PERS_TITUL As ColumnHeader
    Friend WithEvents LBSaveAttachPath As Label
    Friend WithEvents ChBoxManagCompressOdstavce As CheckBox
    Friend WithEvents TxMailSubject As TextBox
    Friend WithEvents LabelINOUT As Label
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItemSelectAll As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemDeSelectAll As ToolStripMenuItem
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents ComboMAkce As ComboBox
    Friend WithEvents CheckBoxZakazka As CheckBox
    Friend WithEvents ChBoxFLAGREAD As CheckBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents ToolTipGeneral As ToolTip
    Friend WithEvents TxNewTelefon As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents NEW_TELEFON As ColumnHeader
    Friend WithEvents ilAttach As ImageList
    Friend WithEvents ButtonOthers As Button
    Friend WithEvents ContextMenuDoklady As ContextMenuStrip
    Friend WithEvents ContextMenuDoklady_Nabidka As ToolStripMenuItem
    Friend WithEvents ContextMenuDoklady_PObj As ToolStripMenuItem
    Friend WithEvents ComboZakazkaID As ComboBoxMultiColums.ComboBoxMultiColums
    Friend WithEvents ComboOblastID As ComboBoxMultiColums.ComboBoxMultiColums
End Class
