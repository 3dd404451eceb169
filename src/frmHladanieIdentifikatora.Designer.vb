<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHladanieIdentifikatora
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
        Me.btnPrerusit = New System.Windows.Forms.Button()
        Me.wrkHladanie = New System.ComponentModel.BackgroundWorker()
        Me.lblPrevereneAdresare = New System.Windows.Forms.Label()
        Me.timStatus = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'btnPrerusit
        '
        Me.btnPrerusit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnPrerusit.Location = New System.Drawing.Point(295, 40)
        Me.btnPrerusit.Name = "btnPrerusit"
        Me.btnPrerusit.Size = New System.Drawing.Size(75, 34)
        Me.btnPrerusit.TabIndex = 0
        Me.btnPrerusit.Text = "Prerušiť"
        Me.btnPrerusit.UseVisualStyleBackColor = True
        '
        'wrkHladanie
        '
        Me.wrkHladanie.WorkerReportsProgress = True
        Me.wrkHladanie.WorkerSupportsCancellation = True
        '
        'lblPrevereneAdresare
        '
        Me.lblPrevereneAdresare.AutoSize = True
        Me.lblPrevereneAdresare.Location = New System.Drawing.Point(1, 5)
        Me.lblPrevereneAdresare.Name = "lblPrevereneAdresare"
        Me.lblPrevereneAdresare.Size = New System.Drawing.Size(108, 13)
        Me.lblPrevereneAdresare.TabIndex = 2
        Me.lblPrevereneAdresare.Text = "lblPrevereneAdresare"
        '
        'frmHladanieIdentifikatora
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnPrerusit
        Me.ClientSize = New System.Drawing.Size(664, 81)
        Me.Controls.Add(Me.lblPrevereneAdresare)
        Me.Controls.Add(Me.btnPrerusit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHladanieIdentifikatora"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Hľadanie identifikátora"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnPrerusit As System.Windows.Forms.Button
    Private WithEvents wrkHladanie As System.ComponentModel.BackgroundWorker
    Friend WithEvents lblPrevereneAdresare As System.Windows.Forms.Label
    Private WithEvents timStatus As System.Windows.Forms.Timer

End Class
