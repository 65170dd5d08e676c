<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAttachConfig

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAttachConfig))
        Me.LBAttachPaths = New System.Windows.Forms.ListBox()
        Me.ButtonPathAdd = New System.Windows.Forms.Button()
        Me.ButtonPathDel = New System.Windows.Forms.Button()
        Me.ButtonPathDefault = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'LBAttachPaths
        '
        Me.LBAttachPaths.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBAttachPaths.FormattingEnabled = True
        Me.LBAttachPaths.Location = New System.Drawing.Point(12, 36)
        Me.LBAttachPaths.Name = "LBAttachPaths"
        Me.LBAttachPaths.Size = New System.Drawing.Size(260, 106)
        Me.LBAttachPaths.TabIndex = 2
        Me.ToolTip.SetToolTip(Me.LBAttachPaths, "Poklepáním vyberete cestu která se má používat")
        '
        'ButtonPathAdd
        '
        Me.ButtonPathAdd.Location = New System.Drawing.Point(158, 150)
        Me.ButtonPathAdd.Name = "ButtonPathAdd"
        Me.ButtonPathAdd.Size = New System.Drawing.Size(54, 23)
        Me.ButtonPathAdd.TabIndex = 3
        Me.ButtonPathAdd.Text = "Přidat"
        Me.ToolTip.SetToolTip(Me.ButtonPathAdd, "Přidá novou cestu")
        Me.ButtonPathAdd.UseVisualStyleBackColor = True
        '
        'ButtonPathDel
        '
        Me.ButtonPathDel.Location = New System.Drawing.Point(218, 150)
        Me.ButtonPathDel.Name = "ButtonPathDel"
        Me.ButtonPathDel.Size = New System.Drawing.Size(54, 23)
        Me.ButtonPathDel.TabIndex = 4
        Me.ButtonPathDel.Text = "Smazat"
        Me.ToolTip.SetToolTip(Me.ButtonPathDel, "Smaže vybranou cestu")
        Me.ButtonPathDel.UseVisualStyleBackColor = True
        '
        'ButtonPathDefault
        '
        Me.ButtonPathDefault.Location = New System.Drawing.Point(12, 150)
        Me.ButtonPathDefault.Name = "ButtonPathDefault"
        Me.ButtonPathDefault.Size = New System.Drawing.Size(92, 23)
        Me.ButtonPathDefault.TabIndex = 24
        Me.ButtonPathDefault.Text = "Výchozí cesta"
        Me.ToolTip.SetToolTip(Me.ButtonPathDefault, "Nastaví nakonfigurovanou cestu z BRADATO")
        Me.ButtonPathDefault.UseVisualStyleBackColor = True
        '
        'FrmAttachConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(284, 183)
        Me.Controls.Add(Me.ButtonPathDefault)
        Me.Controls.Add(Me.ButtonPathDel)
        Me.Controls.Add(Me.ButtonPathAdd)
        Me.Controls.Add(Me.LBAttachPaths)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmAttachConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cesta k přílohám"
        Me.Controls.SetChildIndex(Me.LBAttachPaths, 0)
        Me.Controls.SetChildIndex(Me.ButtonPathAdd, 0)
        Me.Controls.SetChildIndex(Me.ButtonPathDel, 0)
        Me.Controls.SetChildIndex(Me.ButtonPathDefault, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LBAttachPaths As System.Windows.Forms.ListBox
    Friend WithEvents ButtonPathAdd As System.Windows.Forms.Button
    Friend WithEvents ButtonPathDel As System.Windows.Forms.Button
    Friend WithEvents ButtonPathDefault As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
End Class
