Option Explicit On
Namespace [Shared]
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AboutForm))
        Me.PicIco = New System.Windows.Forms.PictureBox()
        Me.LabProduct = New System.Windows.Forms.Label()
        Me.LabVersion = New System.Windows.Forms.Label()
        Me.ButOK = New System.Windows.Forms.Button()
        Me.LabMessage = New System.Windows.Forms.Label()
        Me.LabMail = New System.Windows.Forms.Label()
        Me.LabWeb = New System.Windows.Forms.Label()
        CType(Me.PicIco, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicIco
        '
        Me.PicIco.BackColor = System.Drawing.Color.Transparent
        Me.PicIco.Image = CType(resources.GetObject(StringResources.GetString(9491)), System.Drawing.Image)
        Me.PicIco.Location = New System.Drawing.Point(12, 12)
        Me.PicIco.Name = StringResources.GetString(9516)
        Me.PicIco.Size = New System.Drawing.Size(32, 32)
        Me.PicIco.TabIndex = 0
        Me.PicIco.TabStop = False
        '
        'LabProduct
        '
        Me.LabProduct.AutoSize = True
        Me.LabProduct.BackColor = System.Drawing.Color.Transparent
        Me.LabProduct.Font = New System.Drawing.Font(StringResources.GetString(9529), 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabProduct.ForeColor = System.Drawing.Color.White
        Me.LabProduct.Location = New System.Drawing.Point(53, 12)
        Me.LabProduct.Name = StringResources.GetString(9546)
        Me.LabProduct.Size = New System.Drawing.Size(225, 21)
        Me.LabProduct.TabIndex = 0
        Me.LabProduct.Text = StringResources.GetString(9567)
        '
        'LabVersion
        '
        Me.LabVersion.AutoSize = True
        Me.LabVersion.BackColor = System.Drawing.Color.Transparent
        Me.LabVersion.Font = New System.Drawing.Font(StringResources.GetString(9529), 8.25!)
        Me.LabVersion.ForeColor = System.Drawing.Color.White
        Me.LabVersion.Location = New System.Drawing.Point(53, 91)
        Me.LabVersion.Name = StringResources.GetString(9622)
        Me.LabVersion.Size = New System.Drawing.Size(124, 13)
        Me.LabVersion.TabIndex = 3
        Me.LabVersion.Text = StringResources.GetString(9643)
        '
        'ButOK
        '
        Me.ButOK.BackColor = System.Drawing.Color.Transparent
        Me.ButOK.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.ButOK.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(138, Byte), Integer))
        Me.ButOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(11, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButOK.Font = New System.Drawing.Font(StringResources.GetString(1097), 8.25!, System.Drawing.FontStyle.Bold)
        Me.ButOK.ForeColor = System.Drawing.Color.White
        Me.ButOK.Location = New System.Drawing.Point(225, 143)
        Me.ButOK.Name = StringResources.GetString(9692)
        Me.ButOK.Size = New System.Drawing.Size(112, 28)
        Me.ButOK.TabIndex = 5
        Me.ButOK.Text = StringResources.GetString(9703)
        Me.ButOK.UseVisualStyleBackColor = False
        '
        'LabMessage
        '
        Me.LabMessage.AutoSize = True
        Me.LabMessage.BackColor = System.Drawing.Color.Transparent
        Me.LabMessage.Font = New System.Drawing.Font(StringResources.GetString(9529), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabMessage.ForeColor = System.Drawing.Color.Yellow
        Me.LabMessage.Location = New System.Drawing.Point(54, 115)
        Me.LabMessage.Name = StringResources.GetString(9708)
        Me.LabMessage.Size = New System.Drawing.Size(194, 13)
        Me.LabMessage.TabIndex = 4
        Me.LabMessage.Text = StringResources.GetString(9729)
        '
        'LabMail
        '
        Me.LabMail.AutoSize = True
        Me.LabMail.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LabMail.Font = New System.Drawing.Font(StringResources.GetString(9529), 8.25!)
        Me.LabMail.ForeColor = System.Drawing.Color.Cyan
        Me.LabMail.Location = New System.Drawing.Point(54, 67)
        Me.LabMail.Name = StringResources.GetString(9802)
        Me.LabMail.Size = New System.Drawing.Size(153, 13)
        Me.LabMail.TabIndex = 2
        Me.LabMail.Text = StringResources.GetString(9817)
        '
        'LabWeb
        '
        Me.LabWeb.AutoSize = True
        Me.LabWeb.BackColor = System.Drawing.Color.Transparent
        Me.LabWeb.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LabWeb.Font = New System.Drawing.Font(StringResources.GetString(9529), 8.25!)
        Me.LabWeb.ForeColor = System.Drawing.Color.Cyan
        Me.LabWeb.Location = New System.Drawing.Point(54, 43)
        Me.LabWeb.Name = StringResources.GetString(9872)
        Me.LabWeb.Size = New System.Drawing.Size(152, 13)
        Me.LabWeb.TabIndex = 1
        Me.LabWeb.Text = StringResources.GetString(9885)
        '
        'AboutForm
        '
        Me.AcceptButton = Me.ButOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(36, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(351, 183)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabMail)
        Me.Controls.Add(Me.LabWeb)
        Me.Controls.Add(Me.LabMessage)
        Me.Controls.Add(Me.ButOK)
        Me.Controls.Add(Me.LabVersion)
        Me.Controls.Add(Me.LabProduct)
        Me.Controls.Add(Me.PicIco)
        Me.Font = New System.Drawing.Font(StringResources.GetString(9529), 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = StringResources.GetString(9940)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        CType(Me.PicIco, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PicIco As System.Windows.Forms.PictureBox
    Friend WithEvents LabProduct As System.Windows.Forms.Label
    Friend WithEvents LabVersion As System.Windows.Forms.Label
    Friend WithEvents ButOK As System.Windows.Forms.Button
    Friend WithEvents LabMessage As System.Windows.Forms.Label
    Friend WithEvents LabMail As System.Windows.Forms.Label
    Friend WithEvents LabWeb As System.Windows.Forms.Label
End Class
End Namespace
