<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLogin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmLogin))
        Me.ListBoxBRADATOPath = New System.Windows.Forms.ListBox()
        Me.ButtonBRADATOPathAdd = New System.Windows.Forms.Button()
        Me.CheckBoxSaveNameAndPass = New System.Windows.Forms.CheckBox()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonLogin = New System.Windows.Forms.Button()
        Me.TextBoxPassword = New System.Windows.Forms.TextBox()
        Me.TextBoxUserName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FolderBrowserDialogBRADATOPath = New System.Windows.Forms.FolderBrowserDialog()
        Me.TimerAutoLogin = New System.Windows.Forms.Timer(Me.components)
        Me.CheckBoxAutoLogin = New System.Windows.Forms.CheckBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ButtonSettings = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ListBoxBRADATOPath
        '
        Me.ListBoxBRADATOPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBoxBRADATOPath.FormattingEnabled = True
        Me.ListBoxBRADATOPath.Location = New System.Drawing.Point(11, 192)
        Me.ListBoxBRADATOPath.Name = "ListBoxBRADATOPath"
        Me.ListBoxBRADATOPath.Size = New System.Drawing.Size(261, 69)
        Me.ListBoxBRADATOPath.TabIndex = 9
        Me.ListBoxBRADATOPath.TabStop = False
        '
        'ButtonBRADATOPathAdd
        '
        Me.ButtonBRADATOPathAdd.Location = New System.Drawing.Point(10, 165)
        Me.ButtonBRADATOPathAdd.Name = "ButtonBRADATOPathAdd"
        Me.ButtonBRADATOPathAdd.Size = New System.Drawing.Size(97, 21)
        Me.ButtonBRADATOPathAdd.TabIndex = 10
        Me.ButtonBRADATOPathAdd.TabStop = False
        Me.ButtonBRADATOPathAdd.Text = "Přidat bradato cestu"
        Me.ButtonBRADATOPathAdd.UseVisualStyleBackColor = False
        '
        'CheckBoxSaveNameAndPass
        '
        Me.CheckBoxSaveNameAndPass.AutoSize = True
        Me.CheckBoxSaveNameAndPass.Location = New System.Drawing.Point(11, 112)
        Me.CheckBoxSaveNameAndPass.Name = "CheckBoxSaveNameAndPass"
        Me.CheckBoxSaveNameAndPass.Size = New System.Drawing.Size(125, 17)
        Me.CheckBoxSaveNameAndPass.TabIndex = 19
        Me.CheckBoxSaveNameAndPass.TabStop = False
        Me.CheckBoxSaveNameAndPass.Text = "Uložit Jméno a Heslo"
        Me.ToolTip.SetToolTip(Me.CheckBoxSaveNameAndPass, "Jméno a heslo se uloží (šifrovaně)")
        Me.CheckBoxSaveNameAndPass.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ButtonCancel.Location = New System.Drawing.Point(178, 84)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(94, 23)
        Me.ButtonCancel.TabIndex = 4
        Me.ButtonCancel.Text = "Cancel"
        '
        'ButtonLogin
        '
        Me.ButtonLogin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonLogin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ButtonLogin.Location = New System.Drawing.Point(178, 45)
        Me.ButtonLogin.Name = "ButtonLogin"
        Me.ButtonLogin.Size = New System.Drawing.Size(94, 23)
        Me.ButtonLogin.TabIndex = 3
        Me.ButtonLogin.Text = "Přihlásit"
        '
        'TextBoxPassword
        '
        Me.TextBoxPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxPassword.Location = New System.Drawing.Point(11, 85)
        Me.TextBoxPassword.MaxLength = 16
        Me.TextBoxPassword.Name = "TextBoxPassword"
        Me.TextBoxPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxPassword.Size = New System.Drawing.Size(147, 20)
        Me.TextBoxPassword.TabIndex = 2
        Me.TextBoxPassword.WordWrap = False
        '
        'TextBoxUserName
        '
        Me.TextBoxUserName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxUserName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxUserName.Location = New System.Drawing.Point(11, 46)
        Me.TextBoxUserName.MaxLength = 16
        Me.TextBoxUserName.Name = "TextBoxUserName"
        Me.TextBoxUserName.Size = New System.Drawing.Size(147, 20)
        Me.TextBoxUserName.TabIndex = 1
        Me.TextBoxUserName.WordWrap = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(11, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(147, 23)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Heslo:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label2.Location = New System.Drawing.Point(11, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(147, 23)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Jméno:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FolderBrowserDialogBRADATOPath
        '
        Me.FolderBrowserDialogBRADATOPath.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'TimerAutoLogin
        '
        Me.TimerAutoLogin.Interval = 1
        '
        'CheckBoxAutoLogin
        '
        Me.CheckBoxAutoLogin.AutoSize = True
        Me.CheckBoxAutoLogin.Location = New System.Drawing.Point(11, 132)
        Me.CheckBoxAutoLogin.Name = "CheckBoxAutoLogin"
        Me.CheckBoxAutoLogin.Size = New System.Drawing.Size(135, 17)
        Me.CheckBoxAutoLogin.TabIndex = 21
        Me.CheckBoxAutoLogin.TabStop = False
        Me.CheckBoxAutoLogin.Text = "Automatické přihlášení"
        Me.ToolTip.SetToolTip(Me.CheckBoxAutoLogin, "Dojde k automatickémů přihlášení po 5s" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Je nutné mít uložené jmené a heslo")
        Me.CheckBoxAutoLogin.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(233, 169)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Label3"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(178, 70)
        Me.ProgressBar1.MarqueeAnimationSpeed = 20
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(94, 10)
        Me.ProgressBar1.Step = 5
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 26
        Me.ProgressBar1.Visible = False
        '
        'ButtonSettings
        '
        Me.ButtonSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ButtonSettings.Location = New System.Drawing.Point(178, 269)
        Me.ButtonSettings.Name = "ButtonSettings"
        Me.ButtonSettings.Size = New System.Drawing.Size(94, 23)
        Me.ButtonSettings.TabIndex = 38
        Me.ButtonSettings.Text = "Nastavení"
        Me.ButtonSettings.UseVisualStyleBackColor = False
        '
        'FrmLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(284, 302)
        Me.ControlBox = False
        Me.Controls.Add(Me.ButtonSettings)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CheckBoxAutoLogin)
        Me.Controls.Add(Me.CheckBoxSaveNameAndPass)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonLogin)
        Me.Controls.Add(Me.TextBoxPassword)
        Me.Controls.Add(Me.TextBoxUserName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ButtonBRADATOPathAdd)
        Me.Controls.Add(Me.ListBoxBRADATOPath)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BRADATO Mail Icon - Přihlášení"
        Me.Controls.SetChildIndex(Me.ListBoxBRADATOPath, 0)
        Me.Controls.SetChildIndex(Me.ButtonBRADATOPathAdd, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.TextBoxUserName, 0)
        Me.Controls.SetChildIndex(Me.TextBoxPassword, 0)
        Me.Controls.SetChildIndex(Me.ButtonLogin, 0)
        Me.Controls.SetChildIndex(Me.ButtonCancel, 0)
        Me.Controls.SetChildIndex(Me.CheckBoxSaveNameAndPass, 0)
        Me.Controls.SetChildIndex(Me.CheckBoxAutoLogin, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.ProgressBar1, 0)
        Me.Controls.SetChildIndex(Me.ButtonSettings, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ListBoxBRADATOPath As System.Windows.Forms.ListBox
    Friend WithEvents ButtonBRADATOPathAdd As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxUserName As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPassword As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLogin As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents CheckBoxSaveNameAndPass As System.Windows.Forms.CheckBox
    Friend WithEvents FolderBrowserDialogBRADATOPath As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TimerAutoLogin As System.Windows.Forms.Timer
    Friend WithEvents CheckBoxAutoLogin As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ButtonSettings As System.Windows.Forms.Button

End Class
