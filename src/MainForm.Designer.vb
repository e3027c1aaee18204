<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.FileOpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.FileSaveDialog = New System.Windows.Forms.SaveFileDialog()
        Me.MenuBar = New System.Windows.Forms.MainMenu(Me.components)
        Me.HelpMenu = New System.Windows.Forms.MenuItem()
        Me.HelpMenuItem = New System.Windows.Forms.MenuItem()
        Me.TutorialMenuItem = New System.Windows.Forms.MenuItem()
        Me.SeparatorMenuItem1 = New System.Windows.Forms.MenuItem()
        Me.UpdateMenuItem = New System.Windows.Forms.MenuItem()
        Me.SeparatorMenuItem2 = New System.Windows.Forms.MenuItem()
        Me.BuyMenuItem = New System.Windows.Forms.MenuItem()
        Me.RegisterMenuItem = New System.Windows.Forms.MenuItem()
        Me.SeparatorMenuItem3 = New System.Windows.Forms.MenuItem()
        Me.AboutMenuItem = New System.Windows.Forms.MenuItem()
        Me.ExitMenuItem = New System.Windows.Forms.MenuItem()
        Me.FacebookIcon = New System.Windows.Forms.PictureBox()
        Me.grpInput = New System.Windows.Forms.GroupBox()
        Me.BrowseSourceButton = New System.Windows.Forms.Button()
        Me.txtSPDF = New System.Windows.Forms.TextBox()
        Me.lblSource = New System.Windows.Forms.Label()
        Me.grpImages = New System.Windows.Forms.GroupBox()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.cmdReplace = New System.Windows.Forms.Button()
        Me.lstVImage = New System.Windows.Forms.ListView()
        Me.IdColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.StatusColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblImages = New System.Windows.Forms.Label()
        Me.lblPreview = New System.Windows.Forms.Label()
        Me.picPDF = New System.Windows.Forms.PictureBox()
        Me.cmdStart = New System.Windows.Forms.Button()
        CType(Me.FacebookIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpInput.SuspendLayout()
        Me.grpImages.SuspendLayout()
        CType(Me.picPDF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FileOpenDialog
        '
        Me.FileOpenDialog.FileName = "OpenFileDialog1"
        '
        'MenuBar
        '
        Me.MenuBar.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.HelpMenu, Me.ExitMenuItem})
        '
        'HelpMenu
        '
        Me.HelpMenu.Index = 0
        Me.HelpMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.HelpMenuItem, Me.TutorialMenuItem, Me.SeparatorMenuItem1, Me.UpdateMenuItem, Me.SeparatorMenuItem2, Me.BuyMenuItem, Me.RegisterMenuItem, Me.SeparatorMenuItem3, Me.AboutMenuItem})
        Me.HelpMenu.Text = "Help"
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.Index = 0
        Me.HelpMenuItem.Text = "Help"
        '
        'TutorialMenuItem
        '
        Me.TutorialMenuItem.Index = 1
        Me.TutorialMenuItem.Text = "Online Video Tutorial"
        '
        'SeparatorMenuItem1
        '
        Me.SeparatorMenuItem1.Index = 2
        Me.SeparatorMenuItem1.Text = "-"
        '
        'UpdateMenuItem
        '
        Me.UpdateMenuItem.Index = 3
        Me.UpdateMenuItem.Text = "Check For Updates"
        '
        'SeparatorMenuItem2
        '
        Me.SeparatorMenuItem2.Index = 4
        Me.SeparatorMenuItem2.Text = "-"
        '
        'BuyMenuItem
        '
        Me.BuyMenuItem.Index = 5
        Me.BuyMenuItem.Text = "Purchase Subscription"
        '
        'RegisterMenuItem
        '
        Me.RegisterMenuItem.Index = 6
        Me.RegisterMenuItem.Text = "Registration"
        '
        'SeparatorMenuItem3
        '
        Me.SeparatorMenuItem3.Index = 7
        Me.SeparatorMenuItem3.Text = "-"
        '
        'AboutMenuItem
        '
        Me.AboutMenuItem.Index = 8
        Me.AboutMenuItem.Text = "About Us"
        '
        'ExitMenuItem
        '
        Me.ExitMenuItem.Index = 1
        Me.ExitMenuItem.Text = "Exit"
        '
        'FacebookIcon
        '
        Me.FacebookIcon.Image = CType(resources.GetObject("picFB.Image"), System.Drawing.Image)
        Me.FacebookIcon.Location = New System.Drawing.Point(757, 81)
        Me.FacebookIcon.Name = "picFB"
        Me.FacebookIcon.Size = New System.Drawing.Size(72, 72)
        Me.FacebookIcon.TabIndex = 15
        Me.FacebookIcon.TabStop = False
        Me.FacebookIcon.Visible = False
        '
        'grpInput
        '
        Me.grpInput.Controls.Add(Me.BrowseSourceButton)
        Me.grpInput.Controls.Add(Me.txtSPDF)
        Me.grpInput.Controls.Add(Me.lblSource)
        Me.grpInput.Location = New System.Drawing.Point(8, 6)
        Me.grpInput.Name = "grpInput"
        Me.grpInput.Size = New System.Drawing.Size(295, 70)
        Me.grpInput.TabIndex = 0
        Me.grpInput.TabStop = False
        Me.grpInput.Text = "Input Options"
        '
        'BrowseSourceButton
        '
        Me.BrowseSourceButton.Location = New System.Drawing.Point(214, 33)
        Me.BrowseSourceButton.Name = "cmdSPDF"
        Me.BrowseSourceButton.Size = New System.Drawing.Size(75, 23)
        Me.BrowseSourceButton.TabIndex = 1
        Me.BrowseSourceButton.Text = "&Open"
        Me.BrowseSourceButton.UseVisualStyleBackColor = True
        '
        'txtSPDF
        '
        Me.txtSPDF.AllowDrop = True
        Me.txtSPDF.BackColor = System.Drawing.SystemColors.Window
        Me.txtSPDF.Location = New System.Drawing.Point(7, 37)
        Me.txtSPDF.Name = "txtSPDF"
        Me.txtSPDF.ReadOnly = True
        Me.txtSPDF.Size = New System.Drawing.Size(200, 20)
        Me.txtSPDF.TabIndex = 2
        Me.txtSPDF.TabStop = False
        Me.txtSPDF.Text = "Select Source PDF"
        Me.txtSPDF.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSource
        '
        Me.lblSource.AutoSize = True
        Me.lblSource.Location = New System.Drawing.Point(7, 20)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(168, 13)
        Me.lblSource.TabIndex = 0
        Me.lblSource.Text = "Select Source PDF (Drag && Drop):"
        '
        'grpImages
        '
        Me.grpImages.Controls.Add(Me.cmdClear)
        Me.grpImages.Controls.Add(Me.cmdReplace)
        Me.grpImages.Controls.Add(Me.lstVImage)
        Me.grpImages.Controls.Add(Me.lblImages)
        Me.grpImages.Location = New System.Drawing.Point(8, 83)
        Me.grpImages.Name = "grpImages"
        Me.grpImages.Size = New System.Drawing.Size(295, 196)
        Me.grpImages.TabIndex = 1
        Me.grpImages.TabStop = False
        Me.grpImages.Text = "Embedded Images"
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(161, 163)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(128, 23)
        Me.cmdClear.TabIndex = 3
        Me.cmdClear.Text = "&Clear/Blank Image"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdReplace
        '
        Me.cmdReplace.Location = New System.Drawing.Point(6, 163)
        Me.cmdReplace.Name = "cmdReplace"
        Me.cmdReplace.Size = New System.Drawing.Size(149, 23)
        Me.cmdReplace.TabIndex = 2
        Me.cmdReplace.Text = "&Replace With"
        Me.cmdReplace.UseVisualStyleBackColor = True
        '
        'lstVImage
        '
        Me.lstVImage.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.IdColumnHeader, Me.StatusColumnHeader})
        Me.lstVImage.Location = New System.Drawing.Point(7, 37)
        Me.lstVImage.Name = "lstVImage"
        Me.lstVImage.Size = New System.Drawing.Size(282, 120)
        Me.lstVImage.TabIndex = 1
        Me.lstVImage.UseCompatibleStateImageBehavior = False
        Me.lstVImage.View = System.Windows.Forms.View.Details
        '
        'IdColumnHeader
        '
        Me.IdColumnHeader.Text = "Image ID"
        Me.IdColumnHeader.Width = 170
        '
        'StatusColumnHeader
        '
        Me.StatusColumnHeader.Text = "Status"
        Me.StatusColumnHeader.Width = 95
        '
        'lblImages
        '
        Me.lblImages.AutoSize = True
        Me.lblImages.Location = New System.Drawing.Point(7, 20)
        Me.lblImages.Name = "lblImages"
        Me.lblImages.Size = New System.Drawing.Size(77, 13)
        Me.lblImages.TabIndex = 0
        Me.lblImages.Text = "List Of &Images:"
        '
        'lblPreview
        '
        Me.lblPreview.AutoSize = True
        Me.lblPreview.Location = New System.Drawing.Point(320, 6)
        Me.lblPreview.Name = "lblPreview"
        Me.lblPreview.Size = New System.Drawing.Size(80, 13)
        Me.lblPreview.TabIndex = 3
        Me.lblPreview.Text = "Preview Image:"
        '
        'picPDF
        '
        Me.picPDF.BackColor = System.Drawing.SystemColors.Window
        Me.picPDF.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picPDF.Location = New System.Drawing.Point(323, 26)
        Me.picPDF.Name = "picPDF"
        Me.picPDF.Size = New System.Drawing.Size(299, 201)
        Me.picPDF.TabIndex = 19
        Me.picPDF.TabStop = False
        '
        'cmdStart
        '
        Me.cmdStart.Location = New System.Drawing.Point(358, 237)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(211, 41)
        Me.cmdStart.TabIndex = 2
        Me.cmdStart.Text = "&Save Updated PDF File"
        Me.cmdStart.UseVisualStyleBackColor = True
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(634, 340)
        Me.Controls.Add(Me.cmdStart)
        Me.Controls.Add(Me.picPDF)
        Me.Controls.Add(Me.lblPreview)
        Me.Controls.Add(Me.grpImages)
        Me.Controls.Add(Me.grpInput)
        Me.Controls.Add(Me.FacebookIcon)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MenuBar
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "S-Ultra PDF Image Replacer"
        CType(Me.FacebookIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInput.ResumeLayout(False)
        Me.grpInput.PerformLayout()
        Me.grpImages.ResumeLayout(False)
        Me.grpImages.PerformLayout()
        CType(Me.picPDF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FileOpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FileSaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MenuBar As System.Windows.Forms.MainMenu
    Friend WithEvents HelpMenu As System.Windows.Forms.MenuItem
    Friend WithEvents HelpMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents TutorialMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SeparatorMenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents UpdateMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SeparatorMenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents BuyMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents RegisterMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SeparatorMenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents AboutMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ExitMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FacebookIcon As System.Windows.Forms.PictureBox
    Friend WithEvents grpInput As System.Windows.Forms.GroupBox
    Friend WithEvents BrowseSourceButton As System.Windows.Forms.Button
    Friend WithEvents txtSPDF As System.Windows.Forms.TextBox
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents grpImages As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdReplace As System.Windows.Forms.Button
    Friend WithEvents lstVImage As System.Windows.Forms.ListView
    Friend WithEvents lblImages As System.Windows.Forms.Label
    Friend WithEvents lblPreview As System.Windows.Forms.Label
    Friend WithEvents picPDF As System.Windows.Forms.PictureBox
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents IdColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusColumnHeader As System.Windows.Forms.ColumnHeader

End Class
