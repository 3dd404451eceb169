<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.fraZoznamAdresarov = New System.Windows.Forms.GroupBox()
        Me.lstZoznamAdresarov = New System.Windows.Forms.ListBox()
        Me.panZoznamAdresarovMenu = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnNovyAdresar = New System.Windows.Forms.Button()
        Me.btnVymazatAdresar = New System.Windows.Forms.Button()
        Me.panMenu = New System.Windows.Forms.Panel()
        Me.lblCitanieIdentifikatoraPrompt = New System.Windows.Forms.Label()
        Me.btnHladaj = New System.Windows.Forms.Button()
        Me.txtKodIdentifikatora = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.imgGALDENIALogo = New System.Windows.Forms.PictureBox()
        Me.timNacitanieIdentifikatora = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnVolbaSeriovejLinky = New System.Windows.Forms.Button()
        Me.fraZoznamAdresarov.SuspendLayout()
        Me.panZoznamAdresarovMenu.SuspendLayout()
        Me.panMenu.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.imgGALDENIALogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraZoznamAdresarov
        '
        Me.fraZoznamAdresarov.Controls.Add(Me.lstZoznamAdresarov)
        Me.fraZoznamAdresarov.Controls.Add(Me.panZoznamAdresarovMenu)
        Me.fraZoznamAdresarov.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraZoznamAdresarov.Location = New System.Drawing.Point(0, 49)
        Me.fraZoznamAdresarov.Name = "fraZoznamAdresarov"
        Me.fraZoznamAdresarov.Size = New System.Drawing.Size(643, 294)
        Me.fraZoznamAdresarov.TabIndex = 1
        Me.fraZoznamAdresarov.TabStop = False
        Me.fraZoznamAdresarov.Text = "Zoznam adresárov na hľadanie"
        '
        'lstZoznamAdresarov
        '
        Me.lstZoznamAdresarov.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstZoznamAdresarov.FormattingEnabled = True
        Me.lstZoznamAdresarov.Location = New System.Drawing.Point(3, 16)
        Me.lstZoznamAdresarov.Name = "lstZoznamAdresarov"
        Me.lstZoznamAdresarov.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstZoznamAdresarov.Size = New System.Drawing.Size(555, 275)
        Me.lstZoznamAdresarov.Sorted = True
        Me.lstZoznamAdresarov.TabIndex = 1
        '
        'panZoznamAdresarovMenu
        '
        Me.panZoznamAdresarovMenu.AutoScroll = True
        Me.panZoznamAdresarovMenu.Controls.Add(Me.btnNovyAdresar)
        Me.panZoznamAdresarovMenu.Controls.Add(Me.btnVymazatAdresar)
        Me.panZoznamAdresarovMenu.Dock = System.Windows.Forms.DockStyle.Right
        Me.panZoznamAdresarovMenu.Location = New System.Drawing.Point(558, 16)
        Me.panZoznamAdresarovMenu.Name = "panZoznamAdresarovMenu"
        Me.panZoznamAdresarovMenu.Size = New System.Drawing.Size(82, 275)
        Me.panZoznamAdresarovMenu.TabIndex = 0
        '
        'btnNovyAdresar
        '
        Me.btnNovyAdresar.Location = New System.Drawing.Point(3, 3)
        Me.btnNovyAdresar.Name = "btnNovyAdresar"
        Me.btnNovyAdresar.Size = New System.Drawing.Size(75, 39)
        Me.btnNovyAdresar.TabIndex = 0
        Me.btnNovyAdresar.Text = "Nový adresár"
        Me.btnNovyAdresar.UseVisualStyleBackColor = True
        '
        'btnVymazatAdresar
        '
        Me.btnVymazatAdresar.Location = New System.Drawing.Point(3, 48)
        Me.btnVymazatAdresar.Name = "btnVymazatAdresar"
        Me.btnVymazatAdresar.Size = New System.Drawing.Size(75, 66)
        Me.btnVymazatAdresar.TabIndex = 1
        Me.btnVymazatAdresar.Text = "Vymazať adresár zo zoznamu"
        Me.btnVymazatAdresar.UseVisualStyleBackColor = True
        '
        'panMenu
        '
        Me.panMenu.Controls.Add(Me.Panel2)
        Me.panMenu.Controls.Add(Me.lblCitanieIdentifikatoraPrompt)
        Me.panMenu.Controls.Add(Me.btnHladaj)
        Me.panMenu.Controls.Add(Me.txtKodIdentifikatora)
        Me.panMenu.Controls.Add(Me.Label1)
        Me.panMenu.Controls.Add(Me.Panel1)
        Me.panMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.panMenu.Location = New System.Drawing.Point(0, 0)
        Me.panMenu.Name = "panMenu"
        Me.panMenu.Size = New System.Drawing.Size(643, 49)
        Me.panMenu.TabIndex = 0
        '
        'lblCitanieIdentifikatoraPrompt
        '
        Me.lblCitanieIdentifikatoraPrompt.AutoSize = True
        Me.lblCitanieIdentifikatoraPrompt.Location = New System.Drawing.Point(190, 6)
        Me.lblCitanieIdentifikatoraPrompt.Name = "lblCitanieIdentifikatoraPrompt"
        Me.lblCitanieIdentifikatoraPrompt.Size = New System.Drawing.Size(143, 13)
        Me.lblCitanieIdentifikatoraPrompt.TabIndex = 2
        Me.lblCitanieIdentifikatoraPrompt.Text = "lblCitanieIdentifikatoraPrompt"
        '
        'btnHladaj
        '
        Me.btnHladaj.Location = New System.Drawing.Point(193, 22)
        Me.btnHladaj.Name = "btnHladaj"
        Me.btnHladaj.Size = New System.Drawing.Size(75, 23)
        Me.btnHladaj.TabIndex = 1
        Me.btnHladaj.Text = "Hľadaj"
        Me.btnHladaj.UseVisualStyleBackColor = True
        '
        'txtKodIdentifikatora
        '
        Me.txtKodIdentifikatora.Location = New System.Drawing.Point(12, 25)
        Me.txtKodIdentifikatora.MaxLength = 16
        Me.txtKodIdentifikatora.Name = "txtKodIdentifikatora"
        Me.txtKodIdentifikatora.Size = New System.Drawing.Size(175, 20)
        Me.txtKodIdentifikatora.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtKodIdentifikatora, "Zadajte kód identifikátora, prípadne proložte k čítačke")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Kód identifikátora"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.imgGALDENIALogo)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(516, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(127, 49)
        Me.Panel1.TabIndex = 8
        '
        'imgGALDENIALogo
        '
        Me.imgGALDENIALogo.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgGALDENIALogo.Image = CType(resources.GetObject("imgGALDENIALogo.Image"), System.Drawing.Image)
        Me.imgGALDENIALogo.Location = New System.Drawing.Point(3, 0)
        Me.imgGALDENIALogo.Name = "imgGALDENIALogo"
        Me.imgGALDENIALogo.Size = New System.Drawing.Size(120, 42)
        Me.imgGALDENIALogo.TabIndex = 7
        Me.imgGALDENIALogo.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnVolbaSeriovejLinky)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(401, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(115, 49)
        Me.Panel2.TabIndex = 9
        '
        'btnVolbaSeriovejLinky
        '
        Me.btnVolbaSeriovejLinky.Location = New System.Drawing.Point(0, 0)
        Me.btnVolbaSeriovejLinky.Name = "btnVolbaSeriovejLinky"
        Me.btnVolbaSeriovejLinky.Size = New System.Drawing.Size(110, 40)
        Me.btnVolbaSeriovejLinky.TabIndex = 0
        Me.btnVolbaSeriovejLinky.Text = "Zmena komunikačnej linky"
        Me.btnVolbaSeriovejLinky.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AcceptButton = Me.btnHladaj
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(643, 343)
        Me.Controls.Add(Me.fraZoznamAdresarov)
        Me.Controls.Add(Me.panMenu)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMain"
        Me.fraZoznamAdresarov.ResumeLayout(False)
        Me.panZoznamAdresarovMenu.ResumeLayout(False)
        Me.panMenu.ResumeLayout(False)
        Me.panMenu.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.imgGALDENIALogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraZoznamAdresarov As System.Windows.Forms.GroupBox
    Friend WithEvents panZoznamAdresarovMenu As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnNovyAdresar As System.Windows.Forms.Button
    Friend WithEvents btnVymazatAdresar As System.Windows.Forms.Button
    Friend WithEvents panMenu As System.Windows.Forms.Panel
    Friend WithEvents btnHladaj As System.Windows.Forms.Button
    Friend WithEvents txtKodIdentifikatora As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstZoznamAdresarov As System.Windows.Forms.ListBox
    Private WithEvents timNacitanieIdentifikatora As System.Windows.Forms.Timer
    Friend WithEvents lblCitanieIdentifikatoraPrompt As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents imgGALDENIALogo As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnVolbaSeriovejLinky As System.Windows.Forms.Button

End Class
