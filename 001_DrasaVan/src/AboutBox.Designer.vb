<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutBox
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AboutBox))
        Me.pnlPic = New System.Windows.Forms.Panel()
        Me.lblVersionDate = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.pnlPic.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPic
        '
        Me.pnlPic.BackgroundImage = CType(resources.GetObject("pnlPic.BackgroundImage"), System.Drawing.Image)
        Me.pnlPic.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pnlPic.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlPic.Controls.Add(Me.lblVersionDate)
        Me.pnlPic.Controls.Add(Me.lblVersion)
        Me.pnlPic.Controls.Add(Me.Label11)
        Me.pnlPic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPic.Location = New System.Drawing.Point(9, 9)
        Me.pnlPic.Name = "pnlPic"
        Me.pnlPic.Size = New System.Drawing.Size(338, 294)
        Me.pnlPic.TabIndex = 117
        '
        'lblVersionDate
        '
        Me.lblVersionDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblVersionDate.AutoSize = True
        Me.lblVersionDate.BackColor = System.Drawing.Color.LemonChiffon
        Me.lblVersionDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblVersionDate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblVersionDate.Font = New System.Drawing.Font("Arial", 7.5!, System.Drawing.FontStyle.Bold)
        Me.lblVersionDate.ForeColor = System.Drawing.Color.Black
        Me.lblVersionDate.Location = New System.Drawing.Point(17, 269)
        Me.lblVersionDate.MinimumSize = New System.Drawing.Size(300, 15)
        Me.lblVersionDate.Name = "lblVersionDate"
        Me.lblVersionDate.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblVersionDate.Size = New System.Drawing.Size(300, 15)
        Me.lblVersionDate.TabIndex = 181
        Me.lblVersionDate.Text = "Version"
        Me.lblVersionDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
        Me.lblVersion.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lblVersion.Location = New System.Drawing.Point(7, 327)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(89, 14)
        Me.lblVersion.TabIndex = 1
        Me.lblVersion.Text = "Version Details..."
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(52, 130)
        Me.Label11.Name = "Label11"
        Me.Label11.Padding = New System.Windows.Forms.Padding(4)
        Me.Label11.Size = New System.Drawing.Size(231, 129)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Example Vendor Support Centre" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "        Ph:   (00) 5550 0100" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "        Fax: (00) 5550 0101" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "  www.vendor.example" & _
            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "   Forum: forum.vendor.example" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "support@vendor.example"
        '
        'AboutBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(356, 312)
        Me.Controls.Add(Me.pnlPic)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutBox"
        Me.Padding = New System.Windows.Forms.Padding(9)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About Box..."
        Me.pnlPic.ResumeLayout(False)
        Me.pnlPic.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlPic As System.Windows.Forms.Panel
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblVersionDate As System.Windows.Forms.Label

End Class
