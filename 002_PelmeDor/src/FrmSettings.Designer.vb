<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmSettings
    Inherits PelmeDor.FrmTemp

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSettings))
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.btnIMAPfolderSet = New System.Windows.Forms.Button()
        Me.txIMAPserver = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txIMAPfolder = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txIMAPport = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txIMAPpass = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txIMAPlogin = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnIMAPfolderOutSet = New System.Windows.Forms.Button()
        Me.txIMAPfolderOut = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnIMAPfolderOutDel = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ChBoxFindKontaktPlatnost = New System.Windows.Forms.CheckBox()
        Me.ChBoxComboZakazkaSourceHotovo = New System.Windows.Forms.CheckBox()
        Me.ChBoxDefaultValueFLAGREAD = New System.Windows.Forms.CheckBox()
        Me.ChBoxAutoUncheckEmbeddedAttach = New System.Windows.Forms.CheckBox()
        Me.RadioGroupBoxoMailItemOutOrIn_v3 = New System.Windows.Forms.RadioButton()
        Me.RadioGroupBoxoMailItemOutOrIn_v1 = New System.Windows.Forms.RadioButton()
        Me.txIMAPaddressOut = New System.Windows.Forms.TextBox()
        Me.ChBoxImapSelectOpen = New System.Windows.Forms.CheckBox()
        Me.ChBoxImapLogger = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBoxoMailItemOutOrIn = New System.Windows.Forms.GroupBox()
        Me.ChBoxMsgboxKonDoplneniEmail = New System.Windows.Forms.CheckBox()
        Me.GroupBoxAutoLogin = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumUDAutoLoginTime = New System.Windows.Forms.NumericUpDown()
        Me.ChBoxAutoLogin = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnIMAPtests = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBoxoMailItemOutOrIn.SuspendLayout()
        Me.GroupBoxAutoLogin.SuspendLayout()
        CType(Me.NumUDAutoLoginTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonSave
        '
        Me.ButtonSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSave.Location = New System.Drawing.Point(400, 36)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(75, 23)
        Me.ButtonSave.TabIndex = 0
        Me.ButtonSave.Text = "Uložit"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'btnIMAPfolderSet
        '
        Me.btnIMAPfolderSet.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnIMAPfolderSet.Location = New System.Drawing.Point(239, 158)
        Me.btnIMAPfolderSet.Name = "btnIMAPfolderSet"
        Me.btnIMAPfolderSet.Size = New System.Drawing.Size(36, 23)
        Me.btnIMAPfolderSet.TabIndex = 38
        Me.btnIMAPfolderSet.Text = "..."
        Me.btnIMAPfolderSet.UseVisualStyleBackColor = False
        '
        'txIMAPserver
        '
        Me.txIMAPserver.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txIMAPserver.Location = New System.Drawing.Point(14, 36)
        Me.txIMAPserver.MaxLength = 50
        Me.txIMAPserver.Name = "txIMAPserver"
        Me.txIMAPserver.Size = New System.Drawing.Size(146, 20)
        Me.txIMAPserver.TabIndex = 39
        Me.txIMAPserver.WordWrap = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label4.Location = New System.Drawing.Point(14, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(140, 17)
        Me.Label4.TabIndex = 40
        Me.Label4.Text = "IMAP server:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txIMAPfolder
        '
        Me.txIMAPfolder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txIMAPfolder.Enabled = False
        Me.txIMAPfolder.Location = New System.Drawing.Point(14, 159)
        Me.txIMAPfolder.MaxLength = 100
        Me.txIMAPfolder.Name = "txIMAPfolder"
        Me.txIMAPfolder.Size = New System.Drawing.Size(219, 20)
        Me.txIMAPfolder.TabIndex = 47
        Me.txIMAPfolder.WordWrap = False
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.White
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label8.Location = New System.Drawing.Point(14, 141)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(140, 17)
        Me.Label8.TabIndex = 48
        Me.Label8.Text = "Složka:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txIMAPport
        '
        Me.txIMAPport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txIMAPport.Location = New System.Drawing.Point(178, 36)
        Me.txIMAPport.MaxLength = 16
        Me.txIMAPport.Name = "txIMAPport"
        Me.txIMAPport.Size = New System.Drawing.Size(47, 20)
        Me.txIMAPport.TabIndex = 45
        Me.txIMAPport.Text = "993"
        Me.txIMAPport.WordWrap = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.White
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label7.Location = New System.Drawing.Point(178, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(50, 17)
        Me.Label7.TabIndex = 46
        Me.Label7.Text = "port"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txIMAPpass
        '
        Me.txIMAPpass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txIMAPpass.Location = New System.Drawing.Point(14, 118)
        Me.txIMAPpass.MaxLength = 50
        Me.txIMAPpass.Name = "txIMAPpass"
        Me.txIMAPpass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txIMAPpass.Size = New System.Drawing.Size(146, 20)
        Me.txIMAPpass.TabIndex = 43
        Me.txIMAPpass.WordWrap = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.White
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label6.Location = New System.Drawing.Point(14, 100)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(140, 17)
        Me.Label6.TabIndex = 44
        Me.Label6.Text = "Heslo:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txIMAPlogin
        '
        Me.txIMAPlogin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txIMAPlogin.Location = New System.Drawing.Point(14, 77)
        Me.txIMAPlogin.MaxLength = 50
        Me.txIMAPlogin.Name = "txIMAPlogin"
        Me.txIMAPlogin.Size = New System.Drawing.Size(146, 20)
        Me.txIMAPlogin.TabIndex = 41
        Me.txIMAPlogin.WordWrap = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label5.Location = New System.Drawing.Point(14, 59)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(140, 17)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "Uživatelské jméno:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnIMAPfolderOutSet
        '
        Me.btnIMAPfolderOutSet.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnIMAPfolderOutSet.Location = New System.Drawing.Point(239, 199)
        Me.btnIMAPfolderOutSet.Name = "btnIMAPfolderOutSet"
        Me.btnIMAPfolderOutSet.Size = New System.Drawing.Size(36, 23)
        Me.btnIMAPfolderOutSet.TabIndex = 49
        Me.btnIMAPfolderOutSet.Text = "..."
        Me.btnIMAPfolderOutSet.UseVisualStyleBackColor = False
        '
        'txIMAPfolderOut
        '
        Me.txIMAPfolderOut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txIMAPfolderOut.Enabled = False
        Me.txIMAPfolderOut.Location = New System.Drawing.Point(14, 200)
        Me.txIMAPfolderOut.MaxLength = 100
        Me.txIMAPfolderOut.Name = "txIMAPfolderOut"
        Me.txIMAPfolderOut.Size = New System.Drawing.Size(219, 20)
        Me.txIMAPfolderOut.TabIndex = 50
        Me.txIMAPfolderOut.WordWrap = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(14, 182)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(140, 17)
        Me.Label1.TabIndex = 51
        Me.Label1.Text = "Složka po zpracování:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnIMAPfolderOutDel
        '
        Me.btnIMAPfolderOutDel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnIMAPfolderOutDel.Location = New System.Drawing.Point(281, 199)
        Me.btnIMAPfolderOutDel.Name = "btnIMAPfolderOutDel"
        Me.btnIMAPfolderOutDel.Size = New System.Drawing.Size(36, 23)
        Me.btnIMAPfolderOutDel.TabIndex = 52
        Me.btnIMAPfolderOutDel.Text = "X"
        Me.btnIMAPfolderOutDel.UseVisualStyleBackColor = False
        '
        'ToolTip
        '
        Me.ToolTip.IsBalloon = True
        Me.ToolTip.UseAnimation = False
        Me.ToolTip.UseFading = False
        '
        'ChBoxFindKontaktPlatnost
        '
        Me.ChBoxFindKontaktPlatnost.Location = New System.Drawing.Point(17, 71)
        Me.ChBoxFindKontaktPlatnost.Name = "ChBoxFindKontaktPlatnost"
        Me.ChBoxFindKontaktPlatnost.Size = New System.Drawing.Size(300, 22)
        Me.ChBoxFindKontaktPlatnost.TabIndex = 60
        Me.ChBoxFindKontaktPlatnost.Text = "Hledání pouze v platných záznamech (kontakt, osoba)"
        Me.ToolTip.SetToolTip(Me.ChBoxFindKontaktPlatnost, resources.GetString("ChBoxFindKontaktPlatnost.ToolTip"))
        Me.ChBoxFindKontaktPlatnost.UseVisualStyleBackColor = True
        '
        'ChBoxComboZakazkaSourceHotovo
        '
        Me.ChBoxComboZakazkaSourceHotovo.AutoSize = True
        Me.ChBoxComboZakazkaSourceHotovo.Location = New System.Drawing.Point(17, 55)
        Me.ChBoxComboZakazkaSourceHotovo.Name = "ChBoxComboZakazkaSourceHotovo"
        Me.ChBoxComboZakazkaSourceHotovo.Size = New System.Drawing.Size(219, 17)
        Me.ChBoxComboZakazkaSourceHotovo.TabIndex = 57
        Me.ChBoxComboZakazkaSourceHotovo.Text = "V seznamu zakázek zobrazovat i Hotové"
        Me.ToolTip.SetToolTip(Me.ChBoxComboZakazkaSourceHotovo, "ovlivní seznam zakázek v sekci ostatní." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "pokud bude volba z" &
        "apnuta muže dojít ke spomalení načtení seznamu")
        Me.ChBoxComboZakazkaSourceHotovo.UseVisualStyleBackColor = True
        '
        'ChBoxDefaultValueFLAGREAD
        '
        Me.ChBoxDefaultValueFLAGREAD.AutoSize = True
        Me.ChBoxDefaultValueFLAGREAD.Location = New System.Drawing.Point(17, 37)
        Me.ChBoxDefaultValueFLAGREAD.Name = "ChBoxDefaultValueFLAGREAD"
        Me.ChBoxDefaultValueFLAGREAD.Size = New System.Drawing.Size(150, 17)
        Me.ChBoxDefaultValueFLAGREAD.TabIndex = 56
        Me.ChBoxDefaultValueFLAGREAD.Text = "Výchozí hodnota pro 'Četl'"
        Me.ToolTip.SetToolTip(Me.ChBoxDefaultValueFLAGREAD, "změna defaultní hodnoty pro pole četl v jednání, lze oparativně měnit v sekci osta" &
        "tní")
        Me.ChBoxDefaultValueFLAGREAD.UseVisualStyleBackColor = True
        '
        'ChBoxAutoUncheckEmbeddedAttach
        '
        Me.ChBoxAutoUncheckEmbeddedAttach.AutoSize = True
        Me.ChBoxAutoUncheckEmbeddedAttach.Location = New System.Drawing.Point(17, 19)
        Me.ChBoxAutoUncheckEmbeddedAttach.Name = "ChBoxAutoUncheckEmbeddedAttach"
        Me.ChBoxAutoUncheckEmbeddedAttach.Size = New System.Drawing.Size(232, 17)
        Me.ChBoxAutoUncheckEmbeddedAttach.TabIndex = 55
        Me.ChBoxAutoUncheckEmbeddedAttach.Text = "Automatické odznačení příloh v tělě emailu"
        Me.ToolTip.SetToolTip(Me.ChBoxAutoUncheckEmbeddedAttach, "V záložce ""Přílohy"" dojde k automatickému odznačení všech příloh ktere se nacházejí" &
        " v těle emailu." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Záměrem je neimportovat loga.")
        Me.ChBoxAutoUncheckEmbeddedAttach.UseVisualStyleBackColor = True
        '
        'RadioGroupBoxoMailItemOutOrIn_v3
        '
        Me.RadioGroupBoxoMailItemOutOrIn_v3.AutoSize = True
        Me.RadioGroupBoxoMailItemOutOrIn_v3.Location = New System.Drawing.Point(58, 19)
        Me.RadioGroupBoxoMailItemOutOrIn_v3.Name = "RadioGroupBoxoMailItemOutOrIn_v3"
        Me.RadioGroupBoxoMailItemOutOrIn_v3.Size = New System.Drawing.Size(37, 17)
        Me.RadioGroupBoxoMailItemOutOrIn_v3.TabIndex = 1
        Me.RadioGroupBoxoMailItemOutOrIn_v3.TabStop = True
        Me.RadioGroupBoxoMailItemOutOrIn_v3.Text = "v3"
        Me.ToolTip.SetToolTip(Me.RadioGroupBoxoMailItemOutOrIn_v3, "pro emaily odesílané z outlooku")
        Me.RadioGroupBoxoMailItemOutOrIn_v3.UseVisualStyleBackColor = True
        '
        'RadioGroupBoxoMailItemOutOrIn_v1
        '
        Me.RadioGroupBoxoMailItemOutOrIn_v1.AutoSize = True
        Me.RadioGroupBoxoMailItemOutOrIn_v1.Location = New System.Drawing.Point(17, 19)
        Me.RadioGroupBoxoMailItemOutOrIn_v1.Name = "RadioGroupBoxoMailItemOutOrIn_v1"
        Me.RadioGroupBoxoMailItemOutOrIn_v1.Size = New System.Drawing.Size(37, 17)
        Me.RadioGroupBoxoMailItemOutOrIn_v1.TabIndex = 0
        Me.RadioGroupBoxoMailItemOutOrIn_v1.TabStop = True
        Me.RadioGroupBoxoMailItemOutOrIn_v1.Text = "v1"
        Me.ToolTip.SetToolTip(Me.RadioGroupBoxoMailItemOutOrIn_v1, "pro MS exchange")
        Me.RadioGroupBoxoMailItemOutOrIn_v1.UseVisualStyleBackColor = True
        '
        'txIMAPaddressOut
        '
        Me.txIMAPaddressOut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txIMAPaddressOut.Location = New System.Drawing.Point(14, 241)
        Me.txIMAPaddressOut.MaxLength = 100
        Me.txIMAPaddressOut.Name = "txIMAPaddressOut"
        Me.txIMAPaddressOut.Size = New System.Drawing.Size(303, 20)
        Me.txIMAPaddressOut.TabIndex = 53
        Me.ToolTip.SetToolTip(Me.txIMAPaddressOut, "lze vyplnit více emailů oddělených středníkem >;<")
        Me.txIMAPaddressOut.WordWrap = False
        '
        'ChBoxImapSelectOpen
        '
        Me.ChBoxImapSelectOpen.Location = New System.Drawing.Point(14, 277)
        Me.ChBoxImapSelectOpen.Name = "ChBoxImapSelectOpen"
        Me.ChBoxImapSelectOpen.Size = New System.Drawing.Size(188, 22)
        Me.ChBoxImapSelectOpen.TabIndex = 61
        Me.ChBoxImapSelectOpen.Text = "Nechat otevřený seznam emailů"
        Me.ToolTip.SetToolTip(Me.ChBoxImapSelectOpen, resources.GetString("ChBoxImapSelectOpen.ToolTip"))
        Me.ChBoxImapSelectOpen.UseVisualStyleBackColor = True
        '
        'ChBoxImapLogger
        '
        Me.ChBoxImapLogger.Location = New System.Drawing.Point(177, 75)
        Me.ChBoxImapLogger.Name = "ChBoxImapLogger"
        Me.ChBoxImapLogger.Size = New System.Drawing.Size(72, 22)
        Me.ChBoxImapLogger.TabIndex = 62
        Me.ChBoxImapLogger.Text = "Logování"
        Me.ToolTip.SetToolTip(Me.ChBoxImapLogger, "detailní logování IMAP clienta")
        Me.ChBoxImapLogger.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label3.Location = New System.Drawing.Point(14, 223)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(219, 17)
        Me.Label3.TabIndex = 54
        Me.Label3.Text = "Adresa pro rozpoznání odchozích emailů"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBoxoMailItemOutOrIn
        '
        Me.GroupBoxoMailItemOutOrIn.Controls.Add(Me.RadioGroupBoxoMailItemOutOrIn_v3)
        Me.GroupBoxoMailItemOutOrIn.Controls.Add(Me.RadioGroupBoxoMailItemOutOrIn_v1)
        Me.GroupBoxoMailItemOutOrIn.Location = New System.Drawing.Point(15, 271)
        Me.GroupBoxoMailItemOutOrIn.Name = "GroupBoxoMailItemOutOrIn"
        Me.GroupBoxoMailItemOutOrIn.Size = New System.Drawing.Size(369, 49)
        Me.GroupBoxoMailItemOutOrIn.TabIndex = 59
        Me.GroupBoxoMailItemOutOrIn.TabStop = False
        Me.GroupBoxoMailItemOutOrIn.Text = "Režim rozpoznání příchozí nebo odchozí email (Outlook)"
        '
        'ChBoxMsgboxKonDoplneniEmail
        '
        Me.ChBoxMsgboxKonDoplneniEmail.Location = New System.Drawing.Point(17, 93)
        Me.ChBoxMsgboxKonDoplneniEmail.Name = "ChBoxMsgboxKonDoplneniEmail"
        Me.ChBoxMsgboxKonDoplneniEmail.Size = New System.Drawing.Size(336, 30)
        Me.ChBoxMsgboxKonDoplneniEmail.TabIndex = 58
        Me.ChBoxMsgboxKonDoplneniEmail.Text = "Nezobrazovat dotaz přidání/přepsání emailu ke kontaktu/osobě" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Bude se chov" &
    "at jako NE"
        Me.ChBoxMsgboxKonDoplneniEmail.UseVisualStyleBackColor = True
        '
        'GroupBoxAutoLogin
        '
        Me.GroupBoxAutoLogin.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GroupBoxAutoLogin.Controls.Add(Me.Label10)
        Me.GroupBoxAutoLogin.Controls.Add(Me.Label2)
        Me.GroupBoxAutoLogin.Controls.Add(Me.NumUDAutoLoginTime)
        Me.GroupBoxAutoLogin.Controls.Add(Me.ChBoxAutoLogin)
        Me.GroupBoxAutoLogin.Location = New System.Drawing.Point(15, 55)
        Me.GroupBoxAutoLogin.Name = "GroupBoxAutoLogin"
        Me.GroupBoxAutoLogin.Size = New System.Drawing.Size(369, 48)
        Me.GroupBoxAutoLogin.TabIndex = 54
        Me.GroupBoxAutoLogin.TabStop = False
        Me.GroupBoxAutoLogin.Text = "Automaticné přihlášení"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(83, 21)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(12, 13)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "s"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(19, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "po"
        '
        'NumUDAutoLoginTime
        '
        Me.NumUDAutoLoginTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NumUDAutoLoginTime.Location = New System.Drawing.Point(42, 19)
        Me.NumUDAutoLoginTime.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumUDAutoLoginTime.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumUDAutoLoginTime.Name = "NumUDAutoLoginTime"
        Me.NumUDAutoLoginTime.Size = New System.Drawing.Size(33, 20)
        Me.NumUDAutoLoginTime.TabIndex = 1
        Me.NumUDAutoLoginTime.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ChBoxAutoLogin
        '
        Me.ChBoxAutoLogin.AutoSize = True
        Me.ChBoxAutoLogin.Location = New System.Drawing.Point(129, 0)
        Me.ChBoxAutoLogin.Name = "ChBoxAutoLogin"
        Me.ChBoxAutoLogin.Size = New System.Drawing.Size(15, 14)
        Me.ChBoxAutoLogin.TabIndex = 2
        Me.ChBoxAutoLogin.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ChBoxAutoUncheckEmbeddedAttach)
        Me.GroupBox1.Controls.Add(Me.ChBoxFindKontaktPlatnost)
        Me.GroupBox1.Controls.Add(Me.ChBoxDefaultValueFLAGREAD)
        Me.GroupBox1.Controls.Add(Me.ChBoxComboZakazkaSourceHotovo)
        Me.GroupBox1.Controls.Add(Me.ChBoxMsgboxKonDoplneniEmail)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 109)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(369, 156)
        Me.GroupBox1.TabIndex = 61
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Obecné"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnIMAPtests)
        Me.GroupBox2.Controls.Add(Me.ChBoxImapLogger)
        Me.GroupBox2.Controls.Add(Me.ChBoxImapSelectOpen)
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Controls.Add(Me.txIMAPaddressOut)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txIMAPlogin)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.btnIMAPfolderOutDel)
        Me.GroupBox2.Controls.Add(Me.txIMAPpass)
        Me.GroupBox2.Controls.Add(Me.btnIMAPfolderOutSet)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txIMAPfolderOut)
        Me.GroupBox2.Controls.Add(Me.txIMAPport)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.btnIMAPfolderSet)
        Me.GroupBox2.Controls.Add(Me.txIMAPfolder)
        Me.GroupBox2.Controls.Add(Me.txIMAPserver)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 326)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(369, 322)
        Me.GroupBox2.TabIndex = 62
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "IMAP"
        '
        'btnIMAPtests
        '
        Me.btnIMAPtests.Location = New System.Drawing.Point(175, 97)
        Me.btnIMAPtests.Name = "btnIMAPtests"
        Me.btnIMAPtests.Size = New System.Drawing.Size(68, 23)
        Me.btnIMAPtests.TabIndex = 63
        Me.btnIMAPtests.Text = "Test info"
        Me.btnIMAPtests.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.GroupBox3.Controls.Add(Me.Button2)
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Location = New System.Drawing.Point(249, 19)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(95, 95)
        Me.GroupBox3.TabIndex = 55
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "help"
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Button3.Location = New System.Drawing.Point(6, 64)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(84, 23)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "Seznam.cz"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Button2.Location = New System.Drawing.Point(6, 41)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(84, 23)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Office365.com"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Button1.Location = New System.Drawing.Point(6, 17)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(84, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Gmail"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.UseVisualStyleBackColor = True
        '
        'FrmSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(487, 660)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBoxoMailItemOutOrIn)
        Me.Controls.Add(Me.GroupBoxAutoLogin)
        Me.Controls.Add(Me.ButtonSave)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FrmSettings"
        Me.Controls.SetChildIndex(Me.ButtonSave, 0)
        Me.Controls.SetChildIndex(Me.GroupBoxAutoLogin, 0)
        Me.Controls.SetChildIndex(Me.GroupBoxoMailItemOutOrIn, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.GroupBox2, 0)
        Me.GroupBoxoMailItemOutOrIn.ResumeLayout(False)
        Me.GroupBoxoMailItemOutOrIn.PerformLayout()
        Me.GroupBoxAutoLogin.ResumeLayout(False)
        Me.GroupBoxAutoLogin.PerformLayout()
        CType(Me.NumUDAutoLoginTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonSave As Button
    Friend WithEvents btnIMAPfolderSet As Button
    Friend WithEvents txIMAPserver As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txIMAPfolder As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents txIMAPport As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txIMAPpass As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents txIMAPlogin As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents btnIMAPfolderOutSet As Button
    Friend WithEvents txIMAPfolderOut As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents btnIMAPfolderOutDel As Button
    Friend WithEvents ToolTip As ToolTip
    Friend WithEvents ChBoxFindKontaktPlatnost As CheckBox
    Friend WithEvents GroupBoxoMailItemOutOrIn As GroupBox
    Friend WithEvents RadioGroupBoxoMailItemOutOrIn_v3 As RadioButton
    Friend WithEvents RadioGroupBoxoMailItemOutOrIn_v1 As RadioButton
    Friend WithEvents ChBoxMsgboxKonDoplneniEmail As CheckBox
    Friend WithEvents ChBoxComboZakazkaSourceHotovo As CheckBox
    Friend WithEvents ChBoxDefaultValueFLAGREAD As CheckBox
    Friend WithEvents ChBoxAutoUncheckEmbeddedAttach As CheckBox
    Friend WithEvents GroupBoxAutoLogin As GroupBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents NumUDAutoLoginTime As NumericUpDown
    Friend WithEvents ChBoxAutoLogin As CheckBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents txIMAPaddressOut As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents ChBoxImapSelectOpen As CheckBox
    Friend WithEvents ChBoxImapLogger As CheckBox
    Friend WithEvents btnIMAPtests As Button
End Class
