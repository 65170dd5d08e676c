<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmIMAPselectMail
    Inherits FrmTemp

    'Formulář přepisuje metodu Dispose, aby vyčistil seznam součástí.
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

    'Vyžaduje Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'POZNÁMKA: následující postup je vyžadován aplikací Windows Form Designer.
    'Může být modifikován pomocí aplikace Windows Form Designer.  
    'Neupravovat pomocí editoru kódu.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmIMAPselectMail))
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.LVdate = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.LVod = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.LVSubject = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonReload = New System.Windows.Forms.Button()
        Me.LLoading = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.LVdate, Me.LVod, Me.LVSubject})
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(12, 52)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(1046, 496)
        Me.ListView1.TabIndex = 25
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'LVdate
        '
        Me.LVdate.Text = "datum"
        Me.LVdate.Width = 115
        '
        'LVod
        '
        Me.LVod.Text = "Od"
        Me.LVod.Width = 242
        '
        'LVSubject
        '
        Me.LVSubject.Text = "Předmět"
        Me.LVSubject.Width = 657
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(848, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(179, 13)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "0 - 0 z 0"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ButtonReload
        '
        Me.ButtonReload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonReload.Image = My.Resources.Resources.iconfinder_renew_4168571
        Me.ButtonReload.Location = New System.Drawing.Point(1033, 30)
        Me.ButtonReload.Name = "ButtonReload"
        Me.ButtonReload.Size = New System.Drawing.Size(25, 23)
        Me.ButtonReload.TabIndex = 27
        Me.ButtonReload.UseVisualStyleBackColor = True
        '
        'LLoading
        '
        Me.LLoading.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.LLoading.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LLoading.Location = New System.Drawing.Point(559, 17)
        Me.LLoading.Name = "LLoading"
        Me.LLoading.Size = New System.Drawing.Size(123, 32)
        Me.LLoading.TabIndex = 28
        Me.LLoading.Text = "Načítání..."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 13)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "/INBOX"
        '
        'FrmIMAPselectMail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1070, 560)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LLoading)
        Me.Controls.Add(Me.ButtonReload)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmIMAPselectMail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BRADATO MaIl Icon - Výběr emailu"
        Me.Controls.SetChildIndex(Me.ListView1, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.ButtonReload, 0)
        Me.Controls.SetChildIndex(Me.LLoading, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ListView1 As ListView
    Friend WithEvents LVod As ColumnHeader
    Friend WithEvents LVSubject As ColumnHeader
    Friend WithEvents LVdate As ColumnHeader
    Friend WithEvents Label1 As Label
    Friend WithEvents ButtonReload As Button
    Friend WithEvents LLoading As Label
    Friend WithEvents Label2 As Label
End Class
