<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AboutForm))
        Me.lblDevelop = New System.Windows.Forms.Label()
        Me.lnkCompany = New System.Windows.Forms.LinkLabel()
        Me.lnkWeb = New System.Windows.Forms.LinkLabel()
        Me.lnkEmail = New System.Windows.Forms.LinkLabel()
        Me.picClose = New System.Windows.Forms.PictureBox()
        Me.picFB = New System.Windows.Forms.PictureBox()
        Me.lnkTitle = New System.Windows.Forms.LinkLabel()
        Me.lblVersion = New System.Windows.Forms.Label()
        CType(Me.picClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblDevelop
        '
        Me.lblDevelop.AutoSize = True
        Me.lblDevelop.BackColor = System.Drawing.Color.Transparent
        Me.lblDevelop.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDevelop.Location = New System.Drawing.Point(375, 186)
        Me.lblDevelop.Name = "lblDevelop"
        Me.lblDevelop.Size = New System.Drawing.Size(113, 17)
        Me.lblDevelop.TabIndex = 0
        Me.lblDevelop.Text = "Developed By:"
        '
        'lnkCompany
        '
        Me.lnkCompany.AutoSize = True
        Me.lnkCompany.BackColor = System.Drawing.Color.Transparent
        Me.lnkCompany.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lnkCompany.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkCompany.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lnkCompany.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkCompany.LinkColor = System.Drawing.Color.Fuchsia
        Me.lnkCompany.Location = New System.Drawing.Point(353, 212)
        Me.lnkCompany.Name = "lnkCompany"
        Me.lnkCompany.Size = New System.Drawing.Size(135, 17)
        Me.lnkCompany.TabIndex = 1
        Me.lnkCompany.TabStop = True
        Me.lnkCompany.Text = "BRIGHTLINE SOFT"
        Me.lnkCompany.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        '
        'lnkWeb
        '
        Me.lnkWeb.AutoSize = True
        Me.lnkWeb.BackColor = System.Drawing.Color.Transparent
        Me.lnkWeb.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lnkWeb.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkWeb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lnkWeb.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkWeb.LinkColor = System.Drawing.Color.Fuchsia
        Me.lnkWeb.Location = New System.Drawing.Point(287, 238)
        Me.lnkWeb.Name = "lnkWeb"
        Me.lnkWeb.Size = New System.Drawing.Size(201, 17)
        Me.lnkWeb.TabIndex = 2
        Me.lnkWeb.TabStop = True
        Me.lnkWeb.Text = "www.brightline-soft.example"
        Me.lnkWeb.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        '
        'lnkEmail
        '
        Me.lnkEmail.AutoSize = True
        Me.lnkEmail.BackColor = System.Drawing.Color.Transparent
        Me.lnkEmail.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lnkEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkEmail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lnkEmail.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkEmail.LinkColor = System.Drawing.Color.Fuchsia
        Me.lnkEmail.Location = New System.Drawing.Point(252, 264)
        Me.lnkEmail.Name = "lnkEmail"
        Me.lnkEmail.Size = New System.Drawing.Size(236, 17)
        Me.lnkEmail.TabIndex = 3
        Me.lnkEmail.TabStop = True
        Me.lnkEmail.Text = "support@brightline-soft.example"
        Me.lnkEmail.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        '
        'picClose
        '
        Me.picClose.BackColor = System.Drawing.Color.Transparent
        Me.picClose.Image = CType(resources.GetObject("picClose.Image"), System.Drawing.Image)
        Me.picClose.Location = New System.Drawing.Point(456, 12)
        Me.picClose.Name = "picClose"
        Me.picClose.Size = New System.Drawing.Size(32, 32)
        Me.picClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picClose.TabIndex = 2
        Me.picClose.TabStop = False
        '
        'picFB
        '
        Me.picFB.BackColor = System.Drawing.Color.Transparent
        Me.picFB.Image = CType(resources.GetObject("picFB.Image"), System.Drawing.Image)
        Me.picFB.Location = New System.Drawing.Point(12, 268)
        Me.picFB.Name = "picFB"
        Me.picFB.Size = New System.Drawing.Size(52, 20)
        Me.picFB.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picFB.TabIndex = 3
        Me.picFB.TabStop = False
        '
        'lnkTitle
        '
        Me.lnkTitle.AutoSize = True
        Me.lnkTitle.BackColor = System.Drawing.Color.Transparent
        Me.lnkTitle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lnkTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lnkTitle.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkTitle.LinkColor = System.Drawing.Color.Blue
        Me.lnkTitle.Location = New System.Drawing.Point(12, 186)
        Me.lnkTitle.Name = "lnkTitle"
        Me.lnkTitle.Size = New System.Drawing.Size(125, 17)
        Me.lnkTitle.TabIndex = 4
        Me.lnkTitle.TabStop = True
        Me.lnkTitle.Text = "Application Title"
        Me.lnkTitle.VisitedLinkColor = System.Drawing.Color.Purple
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(12, 212)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(113, 17)
        Me.lblVersion.TabIndex = 5
        Me.lblVersion.Text = "Developed By:"
        '
        'AboutForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(500, 300)
        Me.Controls.Add(Me.picFB)
        Me.Controls.Add(Me.picClose)
        Me.Controls.Add(Me.lnkEmail)
        Me.Controls.Add(Me.lnkWeb)
        Me.Controls.Add(Me.lnkTitle)
        Me.Controls.Add(Me.lnkCompany)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblDevelop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "AboutForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About Form"
        CType(Me.picClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDevelop As System.Windows.Forms.Label
    Friend WithEvents lnkCompany As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkWeb As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkEmail As System.Windows.Forms.LinkLabel
    Friend WithEvents picClose As System.Windows.Forms.PictureBox
    Friend WithEvents picFB As System.Windows.Forms.PictureBox
    Friend WithEvents lnkTitle As System.Windows.Forms.LinkLabel
    Friend WithEvents lblVersion As System.Windows.Forms.Label

End Class
