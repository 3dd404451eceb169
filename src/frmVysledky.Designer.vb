<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVysledky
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
        Me.lvwVysledky = New System.Windows.Forms.ListView()
        Me.colSubor = New System.Windows.Forms.ColumnHeader()
        Me.colPopis = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'lvwVysledky
        '
        Me.lvwVysledky.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSubor, Me.colPopis})
        Me.lvwVysledky.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwVysledky.FullRowSelect = True
        Me.lvwVysledky.Location = New System.Drawing.Point(0, 0)
        Me.lvwVysledky.Name = "lvwVysledky"
        Me.lvwVysledky.Size = New System.Drawing.Size(784, 361)
        Me.lvwVysledky.TabIndex = 0
        Me.lvwVysledky.UseCompatibleStateImageBehavior = False
        Me.lvwVysledky.View = System.Windows.Forms.View.Details
        '
        'colSubor
        '
        Me.colSubor.Text = "Súbor"
        Me.colSubor.Width = 480
        '
        'colPopis
        '
        Me.colPopis.Text = "Popis"
        Me.colPopis.Width = 280
        '
        'frmVysledky
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 361)
        Me.Controls.Add(Me.lvwVysledky)
        Me.MinimizeBox = False
        Me.Name = "frmVysledky"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Nájdené identifikátory"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvwVysledky As System.Windows.Forms.ListView
    Friend WithEvents colSubor As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPopis As System.Windows.Forms.ColumnHeader

End Class
