Option Explicit On
Namespace Brarevia.NetResize
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FontScaleDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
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
        Me.TrkScale = New System.Windows.Forms.TrackBar()
        Me.LabScale = New System.Windows.Forms.Label()
        Me.ButClose = New System.Windows.Forms.Button()
        CType(Me.TrkScale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TrkScale
        '
        Me.TrkScale.LargeChange = 10
        Me.TrkScale.Location = New System.Drawing.Point(12, 12)
        Me.TrkScale.Maximum = 100
        Me.TrkScale.Name = "TrkScale"
        Me.TrkScale.Size = New System.Drawing.Size(214, 45)
        Me.TrkScale.TabIndex = 0
        Me.TrkScale.TickFrequency = 10
        Me.TrkScale.Value = 100
        '
        'LabScale
        '
        Me.LabScale.Location = New System.Drawing.Point(232, 12)
        Me.LabScale.Name = "LabScale"
        Me.LabScale.Size = New System.Drawing.Size(56, 23)
        Me.LabScale.TabIndex = 1
        Me.LabScale.Text = "100 %"
        Me.LabScale.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ButClose
        '
        Me.ButClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButClose.Location = New System.Drawing.Point(213, 63)
        Me.ButClose.Name = "ButClose"
        Me.ButClose.Size = New System.Drawing.Size(75, 23)
        Me.ButClose.TabIndex = 2
        Me.ButClose.Text = "Close"
        '
        'FontScaleDialog
        '
        Me.AcceptButton = Me.ButClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButClose
        Me.ClientSize = New System.Drawing.Size(300, 98)
        Me.Controls.Add(Me.ButClose)
        Me.Controls.Add(Me.LabScale)
        Me.Controls.Add(Me.TrkScale)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FontScaleDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Font Scale"
        CType(Me.TrkScale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TrkScale As System.Windows.Forms.TrackBar
    Friend WithEvents LabScale As System.Windows.Forms.Label
    Friend WithEvents ButClose As System.Windows.Forms.Button
End Class
End Namespace
