<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Login
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Login))
        Me.GroupBoxIP = New System.Windows.Forms.GroupBox
        Me.btnEditLocation = New System.Windows.Forms.Button
        Me.lblLoading = New System.Windows.Forms.Label
        Me.btnConnect = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtMDBLocation = New System.Windows.Forms.TextBox
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblTimer = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblAuto = New System.Windows.Forms.Label
        Me.GroupBoxIP.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBoxIP
        '
        Me.GroupBoxIP.Controls.Add(Me.btnEditLocation)
        Me.GroupBoxIP.Controls.Add(Me.lblLoading)
        Me.GroupBoxIP.Controls.Add(Me.btnConnect)
        Me.GroupBoxIP.Controls.Add(Me.Label11)
        Me.GroupBoxIP.Controls.Add(Me.txtMDBLocation)
        Me.GroupBoxIP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxIP.Location = New System.Drawing.Point(12, 96)
        Me.GroupBoxIP.Name = "GroupBoxIP"
        Me.GroupBoxIP.Size = New System.Drawing.Size(411, 71)
        Me.GroupBoxIP.TabIndex = 131
        Me.GroupBoxIP.TabStop = False
        Me.GroupBoxIP.Text = "Connection"
        '
        'btnEditLocation
        '
        Me.btnEditLocation.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEditLocation.Location = New System.Drawing.Point(255, 30)
        Me.btnEditLocation.Name = "btnEditLocation"
        Me.btnEditLocation.Size = New System.Drawing.Size(24, 21)
        Me.btnEditLocation.TabIndex = 2
        Me.btnEditLocation.Text = "..."
        Me.btnEditLocation.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnEditLocation.UseVisualStyleBackColor = True
        '
        'lblLoading
        '
        Me.lblLoading.AutoSize = True
        Me.lblLoading.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoading.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblLoading.Location = New System.Drawing.Point(343, 17)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(61, 15)
        Me.lblLoading.TabIndex = 132
        Me.lblLoading.Text = "Loading..."
        Me.lblLoading.Visible = False
        '
        'btnConnect
        '
        Me.btnConnect.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConnect.Image = CType(resources.GetObject("btnConnect.Image"), System.Drawing.Image)
        Me.btnConnect.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnConnect.Location = New System.Drawing.Point(309, 35)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(95, 30)
        Me.btnConnect.TabIndex = 0
        Me.btnConnect.Text = "Connect..."
        Me.btnConnect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(8, 33)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(54, 15)
        Me.Label11.TabIndex = 129
        Me.Label11.Text = "Location"
        '
        'txtMDBLocation
        '
        Me.txtMDBLocation.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.txtMDBLocation.Enabled = False
        Me.txtMDBLocation.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMDBLocation.Location = New System.Drawing.Point(77, 30)
        Me.txtMDBLocation.Name = "txtMDBLocation"
        Me.txtMDBLocation.Size = New System.Drawing.Size(173, 21)
        Me.txtMDBLocation.TabIndex = 1
        Me.txtMDBLocation.Text = "C:\Pbsvb"
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(214, 81)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 133
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label1.Location = New System.Drawing.Point(232, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(149, 17)
        Me.Label1.TabIndex = 133
        Me.Label1.Text = "VELVATIX Query Database"
        '
        'lblTimer
        '
        Me.lblTimer.AutoSize = True
        Me.lblTimer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTimer.Enabled = False
        Me.lblTimer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimer.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblTimer.Location = New System.Drawing.Point(365, 12)
        Me.lblTimer.Name = "lblTimer"
        Me.lblTimer.Size = New System.Drawing.Size(51, 16)
        Me.lblTimer.TabIndex = 133
        Me.lblTimer.Text = "Timer..."
        Me.lblTimer.Visible = False
        '
        'lblAuto
        '
        Me.lblAuto.AutoSize = True
        Me.lblAuto.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAuto.Enabled = False
        Me.lblAuto.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAuto.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblAuto.Location = New System.Drawing.Point(295, 12)
        Me.lblAuto.Name = "lblAuto"
        Me.lblAuto.Size = New System.Drawing.Size(67, 16)
        Me.lblAuto.TabIndex = 134
        Me.lblAuto.Text = "Auto Start:"
        Me.lblAuto.Visible = False
        '
        'Login
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(435, 177)
        Me.Controls.Add(Me.lblAuto)
        Me.Controls.Add(Me.lblTimer)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBoxIP)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Login"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Login"
        Me.GroupBoxIP.ResumeLayout(False)
        Me.GroupBoxIP.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBoxIP As System.Windows.Forms.GroupBox
    Friend WithEvents btnEditLocation As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtMDBLocation As System.Windows.Forms.TextBox
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTimer As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblAuto As System.Windows.Forms.Label
End Class
