<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUrcenieSeriovejLinky
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUrcenieSeriovejLinky))
        Me.Label1 = New System.Windows.Forms.Label
        Me.lstZoznamPortov = New System.Windows.Forms.ListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lstNoveKomunikacneLinky = New System.Windows.Forms.ListBox
        Me.lblPrompt = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtNazovKomunikacnejLinky = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.timEnableDisable = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(150, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Zoznam komunikačných liniek"
        '
        'lstZoznamPortov
        '
        Me.lstZoznamPortov.FormattingEnabled = True
        Me.lstZoznamPortov.Location = New System.Drawing.Point(12, 29)
        Me.lstZoznamPortov.Name = "lstZoznamPortov"
        Me.lstZoznamPortov.Size = New System.Drawing.Size(170, 160)
        Me.lstZoznamPortov.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.lstZoznamPortov, "Aktuálny zoznam komunikačných liniek")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 192)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Nové komunikačné linky"
        '
        'lstNoveKomunikacneLinky
        '
        Me.lstNoveKomunikacneLinky.FormattingEnabled = True
        Me.lstNoveKomunikacneLinky.Location = New System.Drawing.Point(13, 209)
        Me.lstNoveKomunikacneLinky.Name = "lstNoveKomunikacneLinky"
        Me.lstNoveKomunikacneLinky.Size = New System.Drawing.Size(169, 82)
        Me.lstNoveKomunikacneLinky.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.lstNoveKomunikacneLinky, "Nové komunikačné linky od poslednej aktualizácie zoznamu(skúste odpojiť/pripojiť s" & _
                "ériovú linku aby sa objavila v tomto zozname)")
        '
        'lblPrompt
        '
        Me.lblPrompt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblPrompt.ForeColor = System.Drawing.Color.Blue
        Me.lblPrompt.Location = New System.Drawing.Point(189, 13)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(239, 176)
        Me.lblPrompt.TabIndex = 4
        Me.lblPrompt.Text = "lblPrompt"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(189, 192)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(131, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Názov komunikačnej linky"
        '
        'txtNazovKomunikacnejLinky
        '
        Me.txtNazovKomunikacnejLinky.Location = New System.Drawing.Point(192, 209)
        Me.txtNazovKomunikacnejLinky.Name = "txtNazovKomunikacnejLinky"
        Me.txtNazovKomunikacnejLinky.Size = New System.Drawing.Size(128, 20)
        Me.txtNazovKomunikacnejLinky.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtNazovKomunikacnejLinky, "Zadajte názov komunikačného portu(napr.com1, prípadne zvoľte si komunikačnú link" & _
                "u zo zoznamu)")
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(347, 249)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCancel.Size = New System.Drawing.Size(80, 40)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Naspäť"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOk.Image = CType(resources.GetObject("btnOk.Image"), System.Drawing.Image)
        Me.btnOk.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnOk.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOk.Location = New System.Drawing.Point(347, 209)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOk.Size = New System.Drawing.Size(81, 39)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "Ok"
        Me.btnOk.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'timEnableDisable
        '
        '
        'frmUrcenieSeriovejLinky
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 301)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtNazovKomunikacnejLinky)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblPrompt)
        Me.Controls.Add(Me.lstNoveKomunikacneLinky)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lstZoznamPortov)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUrcenieSeriovejLinky"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Určenie sériovej linky"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstZoznamPortov As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstNoveKomunikacneLinky As System.Windows.Forms.ListBox
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtNazovKomunikacnejLinky As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents timEnableDisable As System.Windows.Forms.Timer
End Class
