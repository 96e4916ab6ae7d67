<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.LicenseInformationGroup = New System.Windows.Forms.GroupBox()
        Me.LicenseTypeLabel = New System.Windows.Forms.Label()
        Me.IssuedToCaption = New System.Windows.Forms.Label()
        Me.ExpiresLabel = New System.Windows.Forms.Label()
        Me.ComputerNameLabel = New System.Windows.Forms.Label()
        Me.CompanyLabel = New System.Windows.Forms.Label()
        Me.IssuedToLabel = New System.Windows.Forms.Label()
        Me.ApplicationNameLabel = New System.Windows.Forms.Label()
        Me.ProductCaption = New System.Windows.Forms.Label()
        Me.CompanyCaption = New System.Windows.Forms.Label()
        Me.LicenseTypeCaption = New System.Windows.Forms.Label()
        Me.ExpiresCaption = New System.Windows.Forms.Label()
        Me.ComputerNameCaption = New System.Windows.Forms.Label()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ImportButton = New System.Windows.Forms.Button()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.RegisterButton = New System.Windows.Forms.Button()
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.ActivateButton = New System.Windows.Forms.Button()
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.LicenseKeyList = New System.Windows.Forms.ComboBox()
        Me.SectionLabel = New System.Windows.Forms.Label()
        Me.LicenseInformationGroup.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LicenseInformationGroup
        '
        Me.LicenseInformationGroup.Controls.Add(Me.LicenseTypeLabel)
        Me.LicenseInformationGroup.Controls.Add(Me.IssuedToCaption)
        Me.LicenseInformationGroup.Controls.Add(Me.ExpiresLabel)
        Me.LicenseInformationGroup.Controls.Add(Me.ComputerNameLabel)
        Me.LicenseInformationGroup.Controls.Add(Me.CompanyLabel)
        Me.LicenseInformationGroup.Controls.Add(Me.IssuedToLabel)
        Me.LicenseInformationGroup.Controls.Add(Me.ApplicationNameLabel)
        Me.LicenseInformationGroup.Controls.Add(Me.ProductCaption)
        Me.LicenseInformationGroup.Controls.Add(Me.CompanyCaption)
        Me.LicenseInformationGroup.Controls.Add(Me.LicenseTypeCaption)
        Me.LicenseInformationGroup.Controls.Add(Me.ExpiresCaption)
        Me.LicenseInformationGroup.Controls.Add(Me.ComputerNameCaption)
        Me.LicenseInformationGroup.Location = New System.Drawing.Point(15, 59)
        Me.LicenseInformationGroup.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LicenseInformationGroup.Name = "GroupBox"
        Me.LicenseInformationGroup.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LicenseInformationGroup.Size = New System.Drawing.Size(375, 140)
        Me.LicenseInformationGroup.TabIndex = 0
        Me.LicenseInformationGroup.TabStop = False
        Me.LicenseInformationGroup.Text = "License Information"
        '
        'LicenseTypeLabel
        '
        Me.LicenseTypeLabel.AutoSize = True
        Me.LicenseTypeLabel.Location = New System.Drawing.Point(106, 106)
        Me.LicenseTypeLabel.Name = "Label1"
        Me.LicenseTypeLabel.Size = New System.Drawing.Size(12, 16)
        Me.LicenseTypeLabel.TabIndex = 11
        Me.LicenseTypeLabel.Text = "-"
        '
        'IssuedToCaption
        '
        Me.IssuedToCaption.AutoSize = True
        Me.IssuedToCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IssuedToCaption.Location = New System.Drawing.Point(22, 42)
        Me.IssuedToCaption.Name = "Label3"
        Me.IssuedToCaption.Size = New System.Drawing.Size(78, 16)
        Me.IssuedToCaption.TabIndex = 10
        Me.IssuedToCaption.Text = "Issued To: "
        '
        'ExpiresLabel
        '
        Me.ExpiresLabel.AutoSize = True
        Me.ExpiresLabel.Location = New System.Drawing.Point(106, 90)
        Me.ExpiresLabel.Name = "IssuedTo"
        Me.ExpiresLabel.Size = New System.Drawing.Size(12, 16)
        Me.ExpiresLabel.TabIndex = 9
        Me.ExpiresLabel.Text = "-"
        '
        'ComputerNameLabel
        '
        Me.ComputerNameLabel.AutoSize = True
        Me.ComputerNameLabel.Location = New System.Drawing.Point(106, 58)
        Me.ComputerNameLabel.Name = "Label5"
        Me.ComputerNameLabel.Size = New System.Drawing.Size(12, 16)
        Me.ComputerNameLabel.TabIndex = 8
        Me.ComputerNameLabel.Text = "-"
        '
        'CompanyLabel
        '
        Me.CompanyLabel.AutoSize = True
        Me.CompanyLabel.Location = New System.Drawing.Point(106, 26)
        Me.CompanyLabel.Name = "Expires"
        Me.CompanyLabel.Size = New System.Drawing.Size(12, 16)
        Me.CompanyLabel.TabIndex = 7
        Me.CompanyLabel.Text = "-"
        '
        'IssuedToLabel
        '
        Me.IssuedToLabel.AutoSize = True
        Me.IssuedToLabel.Location = New System.Drawing.Point(106, 42)
        Me.IssuedToLabel.Name = "ComputerName"
        Me.IssuedToLabel.Size = New System.Drawing.Size(12, 16)
        Me.IssuedToLabel.TabIndex = 6
        Me.IssuedToLabel.Text = "-"
        '
        'ApplicationNameLabel
        '
        Me.ApplicationNameLabel.AutoSize = True
        Me.ApplicationNameLabel.Location = New System.Drawing.Point(106, 74)
        Me.ApplicationNameLabel.Name = "Company"
        Me.ApplicationNameLabel.Size = New System.Drawing.Size(12, 16)
        Me.ApplicationNameLabel.TabIndex = 5
        Me.ApplicationNameLabel.Text = "-"
        '
        'ProductCaption
        '
        Me.ProductCaption.AutoSize = True
        Me.ProductCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProductCaption.Location = New System.Drawing.Point(39, 74)
        Me.ProductCaption.Name = "Status"
        Me.ProductCaption.Size = New System.Drawing.Size(61, 16)
        Me.ProductCaption.TabIndex = 4
        Me.ProductCaption.Text = "Product: "
        '
        'CompanyCaption
        '
        Me.CompanyCaption.AutoSize = True
        Me.CompanyCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompanyCaption.Location = New System.Drawing.Point(30, 26)
        Me.CompanyCaption.Name = "Label4"
        Me.CompanyCaption.Size = New System.Drawing.Size(70, 16)
        Me.CompanyCaption.TabIndex = 3
        Me.CompanyCaption.Text = "Company: "
        '
        'LicenseTypeCaption
        '
        Me.LicenseTypeCaption.AutoSize = True
        Me.LicenseTypeCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LicenseTypeCaption.Location = New System.Drawing.Point(52, 106)
        Me.LicenseTypeCaption.Name = "ApplicationName"
        Me.LicenseTypeCaption.Size = New System.Drawing.Size(48, 16)
        Me.LicenseTypeCaption.TabIndex = 2
        Me.LicenseTypeCaption.Text = "Type: "
        '
        'ExpiresCaption
        '
        Me.ExpiresCaption.AutoSize = True
        Me.ExpiresCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExpiresCaption.Location = New System.Drawing.Point(42, 90)
        Me.ExpiresCaption.Name = "Label6"
        Me.ExpiresCaption.Size = New System.Drawing.Size(58, 16)
        Me.ExpiresCaption.TabIndex = 1
        Me.ExpiresCaption.Text = "Expires: "
        '
        'ComputerNameCaption
        '
        Me.ComputerNameCaption.AutoSize = True
        Me.ComputerNameCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComputerNameCaption.Location = New System.Drawing.Point(63, 58)
        Me.ComputerNameCaption.Name = "LicenseKeyList"
        Me.ComputerNameCaption.Size = New System.Drawing.Size(37, 16)
        Me.ComputerNameCaption.TabIndex = 0
        Me.ComputerNameCaption.Text = "PC: "
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(320, 223)
        Me.CloseButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(70, 28)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = "Close"
        Me.HelpToolTip.SetToolTip(Me.CloseButton, "Closes KeyManager.")
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ImportButton
        '
        Me.ImportButton.Location = New System.Drawing.Point(237, 223)
        Me.ImportButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ImportButton.Name = "ImportButton"
        Me.ImportButton.Size = New System.Drawing.Size(75, 28)
        Me.ImportButton.TabIndex = 2
        Me.ImportButton.Text = "Import..."
        Me.HelpToolTip.SetToolTip(Me.ImportButton, "Import a new license key.")
        Me.ImportButton.UseVisualStyleBackColor = True
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel.ForeColor = System.Drawing.Color.Green
        Me.StatusLabel.Location = New System.Drawing.Point(12, 203)
        Me.StatusLabel.Name = "Label2"
        Me.StatusLabel.Size = New System.Drawing.Size(178, 16)
        Me.StatusLabel.TabIndex = 10
        Me.StatusLabel.Text = "Renlavex License Management"
        '
        'RegisterButton
        '
        Me.RegisterButton.BackColor = System.Drawing.SystemColors.Control
        Me.RegisterButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RegisterButton.ForeColor = System.Drawing.Color.Green
        Me.RegisterButton.Location = New System.Drawing.Point(15, 260)
        Me.RegisterButton.Name = "RegisterButton"
        Me.RegisterButton.Size = New System.Drawing.Size(375, 28)
        Me.RegisterButton.TabIndex = 11
        Me.RegisterButton.Text = "Generate Activation Key"
        Me.HelpToolTip.SetToolTip(Me.RegisterButton, "Generate a new license key request to activate this license.")
        Me.RegisterButton.UseVisualStyleBackColor = True
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.BackColor = System.Drawing.SystemColors.Control
        Me.LogoPictureBox.ErrorImage = Nothing
        Me.LogoPictureBox.Image = Global.UiResources.lock
        Me.LogoPictureBox.Location = New System.Drawing.Point(364, 55)
        Me.LogoPictureBox.Name = "PictureBox1"
        Me.LogoPictureBox.Size = New System.Drawing.Size(32, 32)
        Me.LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.LogoPictureBox.TabIndex = 10
        Me.LogoPictureBox.TabStop = False
        '
        'ActivateButton
        '
        Me.ActivateButton.Location = New System.Drawing.Point(110, 223)
        Me.ActivateButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ActivateButton.Name = "ActivateButton"
        Me.ActivateButton.Size = New System.Drawing.Size(121, 28)
        Me.ActivateButton.TabIndex = 12
        Me.ActivateButton.Text = "Activate Online"
        Me.HelpToolTip.SetToolTip(Me.ActivateButton, "Activate your license using an existing activation key.")
        Me.ActivateButton.UseVisualStyleBackColor = True
        '
        'LicenseKeyList
        '
        Me.LicenseKeyList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LicenseKeyList.FormattingEnabled = True
        Me.LicenseKeyList.Location = New System.Drawing.Point(141, 17)
        Me.LicenseKeyList.Name = "ListBox1"
        Me.LicenseKeyList.Size = New System.Drawing.Size(249, 24)
        Me.LicenseKeyList.TabIndex = 13
        '
        'SectionLabel
        '
        Me.SectionLabel.AutoSize = True
        Me.SectionLabel.Location = New System.Drawing.Point(12, 25)
        Me.SectionLabel.Name = "Label8"
        Me.SectionLabel.Size = New System.Drawing.Size(123, 16)
        Me.SectionLabel.TabIndex = 14
        Me.SectionLabel.Text = "Product Licensed: "
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(409, 301)
        Me.Controls.Add(Me.SectionLabel)
        Me.Controls.Add(Me.LicenseKeyList)
        Me.Controls.Add(Me.ActivateButton)
        Me.Controls.Add(Me.RegisterButton)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.ImportButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.LicenseInformationGroup)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ValraFen"
        Me.LicenseInformationGroup.ResumeLayout(False)
        Me.LicenseInformationGroup.PerformLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LicenseInformationGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ImportButton As System.Windows.Forms.Button
    Friend WithEvents ComputerNameCaption As System.Windows.Forms.Label
    Friend WithEvents LicenseTypeCaption As System.Windows.Forms.Label
    Friend WithEvents ExpiresCaption As System.Windows.Forms.Label
    Friend WithEvents ProductCaption As System.Windows.Forms.Label
    Friend WithEvents ExpiresLabel As System.Windows.Forms.Label
    Friend WithEvents ComputerNameLabel As System.Windows.Forms.Label
    Friend WithEvents CompanyLabel As System.Windows.Forms.Label
    Friend WithEvents IssuedToLabel As System.Windows.Forms.Label
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents RegisterButton As System.Windows.Forms.Button
    Friend WithEvents ActivateButton As System.Windows.Forms.Button
    Friend WithEvents LicenseTypeLabel As System.Windows.Forms.Label
    Friend WithEvents IssuedToCaption As System.Windows.Forms.Label
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents LicenseKeyList As System.Windows.Forms.ComboBox
    Friend WithEvents SectionLabel As System.Windows.Forms.Label
    Friend WithEvents ApplicationNameLabel As System.Windows.Forms.Label
    Friend WithEvents CompanyCaption As System.Windows.Forms.Label

End Class
