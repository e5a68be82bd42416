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
        Me.ButtonIcon = New System.Windows.Forms.Button()
        Me.TextBoxTitle = New System.Windows.Forms.TextBox()
        Me.LabelTitle = New System.Windows.Forms.Label()
        Me.LabelIcon = New System.Windows.Forms.Label()
        Me.TextBoxIcon = New System.Windows.Forms.TextBox()
        Me.ButtonTitle = New System.Windows.Forms.Button()
        Me.ButtonCreate = New System.Windows.Forms.Button()
        Me.ButtonDonate = New System.Windows.Forms.Button()
        Me.ButtonAbout = New System.Windows.Forms.Button()
        Me.CheckBoxMiniIcon = New System.Windows.Forms.CheckBox()
        Me.LabelTitleId = New System.Windows.Forms.Label()
        Me.TextBoxTitleId = New System.Windows.Forms.TextBox()
        Me.ButtonTitleId = New System.Windows.Forms.Button()
        Me.LabelAbout = New System.Windows.Forms.Label()
        Me.ToolTipInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.LedBulbIcon = New BubbleCreator.Bulb.LedBulb()
        Me.SuspendLayout()
        '
        'ButtonIcon
        '
        Me.ButtonIcon.AllowDrop = True
        Me.ButtonIcon.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonIcon.Location = New System.Drawing.Point(440, 121)
        Me.ButtonIcon.Name = "ButtonIcon"
        Me.ButtonIcon.Size = New System.Drawing.Size(22, 22)
        Me.ButtonIcon.TabIndex = 1
        Me.ButtonIcon.Text = "B"
        Me.ButtonIcon.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTipInfo.SetToolTip(Me.ButtonIcon, "Browse")
        Me.ButtonIcon.UseVisualStyleBackColor = True
        '
        'TextBoxTitle
        '
        Me.TextBoxTitle.AllowDrop = True
        Me.TextBoxTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TextBoxTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxTitle.ForeColor = System.Drawing.Color.Black
        Me.TextBoxTitle.Location = New System.Drawing.Point(167, 32)
        Me.TextBoxTitle.MaxLength = 128
        Me.TextBoxTitle.Name = "TextBoxTitle"
        Me.TextBoxTitle.Size = New System.Drawing.Size(267, 21)
        Me.TextBoxTitle.TabIndex = 7
        '
        'LabelTitle
        '
        Me.LabelTitle.AutoSize = True
        Me.LabelTitle.BackColor = System.Drawing.Color.Transparent
        Me.LabelTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTitle.ForeColor = System.Drawing.Color.White
        Me.LabelTitle.Location = New System.Drawing.Point(164, 12)
        Me.LabelTitle.Name = "LabelTitle"
        Me.LabelTitle.Size = New System.Drawing.Size(74, 13)
        Me.LabelTitle.TabIndex = 8
        Me.LabelTitle.Text = "Bubble title:"
        '
        'LabelIcon
        '
        Me.LabelIcon.AutoSize = True
        Me.LabelIcon.BackColor = System.Drawing.Color.Transparent
        Me.LabelIcon.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelIcon.ForeColor = System.Drawing.Color.White
        Me.LabelIcon.Location = New System.Drawing.Point(164, 102)
        Me.LabelIcon.Name = "LabelIcon"
        Me.LabelIcon.Size = New System.Drawing.Size(74, 13)
        Me.LabelIcon.TabIndex = 10
        Me.LabelIcon.Text = "Bubble icon:"
        '
        'TextBoxIcon
        '
        Me.TextBoxIcon.AllowDrop = True
        Me.TextBoxIcon.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TextBoxIcon.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxIcon.ForeColor = System.Drawing.Color.Black
        Me.TextBoxIcon.Location = New System.Drawing.Point(167, 122)
        Me.TextBoxIcon.Name = "TextBoxIcon"
        Me.TextBoxIcon.Size = New System.Drawing.Size(267, 21)
        Me.TextBoxIcon.TabIndex = 9
        '
        'ButtonTitle
        '
        Me.ButtonTitle.AllowDrop = True
        Me.ButtonTitle.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonTitle.Location = New System.Drawing.Point(440, 31)
        Me.ButtonTitle.Name = "ButtonTitle"
        Me.ButtonTitle.Size = New System.Drawing.Size(22, 22)
        Me.ButtonTitle.TabIndex = 11
        Me.ButtonTitle.Text = "B"
        Me.ButtonTitle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTipInfo.SetToolTip(Me.ButtonTitle, "Browse")
        Me.ButtonTitle.UseVisualStyleBackColor = True
        '
        'ButtonCreate
        '
        Me.ButtonCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonCreate.ForeColor = System.Drawing.Color.Black
        Me.ButtonCreate.Image = CType(resources.GetObject("ButtonCreate.Image"), System.Drawing.Image)
        Me.ButtonCreate.Location = New System.Drawing.Point(230, 156)
        Me.ButtonCreate.Name = "ButtonCreate"
        Me.ButtonCreate.Size = New System.Drawing.Size(26, 26)
        Me.ButtonCreate.TabIndex = 26
        Me.ToolTipInfo.SetToolTip(Me.ButtonCreate, "Save PBOOT")
        Me.ButtonCreate.UseVisualStyleBackColor = True
        '
        'ButtonDonate
        '
        Me.ButtonDonate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonDonate.Image = CType(resources.GetObject("ButtonDonate.Image"), System.Drawing.Image)
        Me.ButtonDonate.Location = New System.Drawing.Point(198, 156)
        Me.ButtonDonate.Name = "ButtonDonate"
        Me.ButtonDonate.Size = New System.Drawing.Size(26, 26)
        Me.ButtonDonate.TabIndex = 25
        Me.ToolTipInfo.SetToolTip(Me.ButtonDonate, "Donate")
        Me.ButtonDonate.UseVisualStyleBackColor = True
        '
        'ButtonAbout
        '
        Me.ButtonAbout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonAbout.Image = CType(resources.GetObject("ButtonAbout.Image"), System.Drawing.Image)
        Me.ButtonAbout.Location = New System.Drawing.Point(166, 156)
        Me.ButtonAbout.Name = "ButtonAbout"
        Me.ButtonAbout.Size = New System.Drawing.Size(26, 26)
        Me.ButtonAbout.TabIndex = 24
        Me.ToolTipInfo.SetToolTip(Me.ButtonAbout, "Visit Homepage")
        Me.ButtonAbout.UseVisualStyleBackColor = True
        '
        'CheckBoxMiniIcon
        '
        Me.CheckBoxMiniIcon.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxMiniIcon.AutoSize = True
        Me.CheckBoxMiniIcon.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxMiniIcon.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxMiniIcon.ForeColor = System.Drawing.Color.White
        Me.CheckBoxMiniIcon.Location = New System.Drawing.Point(275, 162)
        Me.CheckBoxMiniIcon.Name = "CheckBoxMiniIcon"
        Me.CheckBoxMiniIcon.Size = New System.Drawing.Size(77, 17)
        Me.CheckBoxMiniIcon.TabIndex = 27
        Me.CheckBoxMiniIcon.Text = "Mini Icon"
        Me.ToolTipInfo.SetToolTip(Me.CheckBoxMiniIcon, "Use Mini icon")
        Me.CheckBoxMiniIcon.UseVisualStyleBackColor = False
        '
        'LabelTitleId
        '
        Me.LabelTitleId.AutoSize = True
        Me.LabelTitleId.BackColor = System.Drawing.Color.Transparent
        Me.LabelTitleId.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTitleId.ForeColor = System.Drawing.Color.White
        Me.LabelTitleId.Location = New System.Drawing.Point(163, 57)
        Me.LabelTitleId.Name = "LabelTitleId"
        Me.LabelTitleId.Size = New System.Drawing.Size(84, 13)
        Me.LabelTitleId.TabIndex = 30
        Me.LabelTitleId.Text = "Bubble titleid:"
        '
        'TextBoxTitleId
        '
        Me.TextBoxTitleId.AllowDrop = True
        Me.TextBoxTitleId.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TextBoxTitleId.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxTitleId.ForeColor = System.Drawing.Color.Black
        Me.TextBoxTitleId.Location = New System.Drawing.Point(166, 77)
        Me.TextBoxTitleId.MaxLength = 9
        Me.TextBoxTitleId.Name = "TextBoxTitleId"
        Me.TextBoxTitleId.Size = New System.Drawing.Size(267, 21)
        Me.TextBoxTitleId.TabIndex = 29
        '
        'ButtonTitleId
        '
        Me.ButtonTitleId.AllowDrop = True
        Me.ButtonTitleId.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonTitleId.Location = New System.Drawing.Point(439, 76)
        Me.ButtonTitleId.Name = "ButtonTitleId"
        Me.ButtonTitleId.Size = New System.Drawing.Size(22, 22)
        Me.ButtonTitleId.TabIndex = 28
        Me.ButtonTitleId.Text = "B"
        Me.ButtonTitleId.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTipInfo.SetToolTip(Me.ButtonTitleId, "Browse")
        Me.ButtonTitleId.UseVisualStyleBackColor = True
        '
        'LabelAbout
        '
        Me.LabelAbout.BackColor = System.Drawing.Color.Transparent
        Me.LabelAbout.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LabelAbout.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelAbout.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LabelAbout.Location = New System.Drawing.Point(0, 185)
        Me.LabelAbout.Name = "LabelAbout"
        Me.LabelAbout.Size = New System.Drawing.Size(474, 18)
        Me.LabelAbout.TabIndex = 31
        Me.LabelAbout.Text = "Written by QUABETOR (C) 2015 "
        Me.LabelAbout.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LedBulbIcon
        '
        Me.LedBulbIcon.BackColor = System.Drawing.Color.Transparent
        Me.LedBulbIcon.Color = System.Drawing.Color.AliceBlue
        Me.LedBulbIcon.Image = Nothing
        Me.LedBulbIcon.ImageIsMini = False
        Me.LedBulbIcon.Location = New System.Drawing.Point(12, 12)
        Me.LedBulbIcon.MaximumSize = New System.Drawing.Size(130, 130)
        Me.LedBulbIcon.MinimumSize = New System.Drawing.Size(130, 130)
        Me.LedBulbIcon.Name = "LedBulbIcon"
        Me.LedBulbIcon.On = True
        Me.LedBulbIcon.Size = New System.Drawing.Size(130, 130)
        Me.LedBulbIcon.TabIndex = 0
        Me.LedBulbIcon.TextString = "..."
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(474, 203)
        Me.Controls.Add(Me.LabelAbout)
        Me.Controls.Add(Me.LabelTitleId)
        Me.Controls.Add(Me.TextBoxTitleId)
        Me.Controls.Add(Me.ButtonTitleId)
        Me.Controls.Add(Me.CheckBoxMiniIcon)
        Me.Controls.Add(Me.ButtonCreate)
        Me.Controls.Add(Me.ButtonDonate)
        Me.Controls.Add(Me.ButtonAbout)
        Me.Controls.Add(Me.ButtonTitle)
        Me.Controls.Add(Me.LabelIcon)
        Me.Controls.Add(Me.TextBoxIcon)
        Me.Controls.Add(Me.LabelTitle)
        Me.Controls.Add(Me.TextBoxTitle)
        Me.Controls.Add(Me.LedBulbIcon)
        Me.Controls.Add(Me.ButtonIcon)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(480, 230)
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Simple PBOOT Creator for PSVita v0.2"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LedBulbIcon As BubbleCreator.Bulb.LedBulb
    Friend WithEvents ButtonIcon As System.Windows.Forms.Button
    Friend WithEvents TextBoxTitle As System.Windows.Forms.TextBox
    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents LabelIcon As System.Windows.Forms.Label
    Friend WithEvents TextBoxIcon As System.Windows.Forms.TextBox
    Friend WithEvents ButtonTitle As System.Windows.Forms.Button
    Friend WithEvents ButtonCreate As System.Windows.Forms.Button
    Friend WithEvents ButtonDonate As System.Windows.Forms.Button
    Friend WithEvents ButtonAbout As System.Windows.Forms.Button
    Friend WithEvents CheckBoxMiniIcon As System.Windows.Forms.CheckBox
    Friend WithEvents LabelTitleId As System.Windows.Forms.Label
    Friend WithEvents TextBoxTitleId As System.Windows.Forms.TextBox
    Friend WithEvents ButtonTitleId As System.Windows.Forms.Button
    Friend WithEvents LabelAbout As System.Windows.Forms.Label
    Friend WithEvents ToolTipInfo As System.Windows.Forms.ToolTip

End Class
