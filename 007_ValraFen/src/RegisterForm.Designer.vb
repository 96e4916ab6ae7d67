<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegisterForm
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RegisterForm))
        Me.GroupBox = New System.Windows.Forms.GroupBox
        Me.LinkLabelAgreement = New System.Windows.Forms.LinkLabel
        Me.Label11 = New System.Windows.Forms.Label
        Me.CheckBoxRegisteredUser = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.CheckBoxAcceptLicense = New System.Windows.Forms.CheckBox
        Me.Description = New System.Windows.Forms.RichTextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.UserPassword = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.UserCountry = New System.Windows.Forms.ComboBox
        Me.UserWebsite = New System.Windows.Forms.TextBox
        Me.UserEmail = New System.Windows.Forms.TextBox
        Me.UserCompany = New System.Windows.Forms.TextBox
        Me.UserName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.RegisterButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.GroupBox.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox
        '
        Me.GroupBox.Controls.Add(Me.LinkLabelAgreement)
        Me.GroupBox.Controls.Add(Me.Label11)
        Me.GroupBox.Controls.Add(Me.CheckBoxRegisteredUser)
        Me.GroupBox.Controls.Add(Me.Label10)
        Me.GroupBox.Controls.Add(Me.CheckBoxAcceptLicense)
        Me.GroupBox.Controls.Add(Me.Description)
        Me.GroupBox.Controls.Add(Me.Label9)
        Me.GroupBox.Controls.Add(Me.Label8)
        Me.GroupBox.Controls.Add(Me.Label7)
        Me.GroupBox.Controls.Add(Me.Label6)
        Me.GroupBox.Controls.Add(Me.UserPassword)
        Me.GroupBox.Controls.Add(Me.Label5)
        Me.GroupBox.Controls.Add(Me.UserCountry)
        Me.GroupBox.Controls.Add(Me.UserWebsite)
        Me.GroupBox.Controls.Add(Me.UserEmail)
        Me.GroupBox.Controls.Add(Me.UserCompany)
        Me.GroupBox.Controls.Add(Me.UserName)
        Me.GroupBox.Controls.Add(Me.Label4)
        Me.GroupBox.Controls.Add(Me.Label3)
        Me.GroupBox.Controls.Add(Me.Label2)
        Me.GroupBox.Controls.Add(Me.Label1)
        Me.GroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox.Name = "GroupBox"
        Me.GroupBox.Size = New System.Drawing.Size(320, 349)
        Me.GroupBox.TabIndex = 0
        Me.GroupBox.TabStop = False
        Me.GroupBox.Text = "Trial license form"
        '
        'LinkLabelAgreement
        '
        Me.LinkLabelAgreement.AutoSize = True
        Me.LinkLabelAgreement.Location = New System.Drawing.Point(171, 324)
        Me.LinkLabelAgreement.Name = "LinkLabelAgreement"
        Me.LinkLabelAgreement.Size = New System.Drawing.Size(99, 16)
        Me.LinkLabelAgreement.TabIndex = 10
        Me.LinkLabelAgreement.TabStop = True
        Me.LinkLabelAgreement.Text = "Read License"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Red
        Me.Label11.Location = New System.Drawing.Point(266, 325)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(13, 16)
        Me.Label11.TabIndex = 103
        Me.Label11.Text = "*"
        '
        'CheckBoxRegisteredUser
        '
        Me.CheckBoxRegisteredUser.AutoSize = True
        Me.CheckBoxRegisteredUser.Location = New System.Drawing.Point(70, 109)
        Me.CheckBoxRegisteredUser.Name = "CheckBoxRegisteredUser"
        Me.CheckBoxRegisteredUser.Size = New System.Drawing.Size(178, 20)
        Me.CheckBoxRegisteredUser.TabIndex = 101
        Me.CheckBoxRegisteredUser.Text = "My company is register user"
        Me.CheckBoxRegisteredUser.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(21, 285)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(63, 16)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "License"
        '
        'CheckBoxAcceptLicense
        '
        Me.CheckBoxAcceptLicense.AutoSize = True
        Me.CheckBoxAcceptLicense.Location = New System.Drawing.Point(25, 323)
        Me.CheckBoxAcceptLicense.Name = "CheckBoxAcceptLicense"
        Me.CheckBoxAcceptLicense.Size = New System.Drawing.Size(153, 20)
        Me.CheckBoxAcceptLicense.TabIndex = 102
        Me.CheckBoxAcceptLicense.Text = "I accept the license"
        Me.CheckBoxAcceptLicense.UseVisualStyleBackColor = True
        '
        'Description
        '
        Me.Description.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Description.Cursor = System.Windows.Forms.Cursors.Default
        Me.Description.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Description.Location = New System.Drawing.Point(15, 27)
        Me.Description.Name = "Description"
        Me.Description.ReadOnly = True
        Me.Description.Size = New System.Drawing.Size(299, 76)
        Me.Description.TabIndex = 100
        Me.Description.TabStop = False
        Me.Description.Text = resources.GetString("Description.Text")
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Red
        Me.Label9.Location = New System.Drawing.Point(249, 194)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(13, 16)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "*"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(249, 287)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(13, 16)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "*"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(249, 261)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(13, 16)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "*"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(249, 141)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(13, 16)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "*"
        '
        'UserPassword
        '
        Me.UserPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UserPassword.Location = New System.Drawing.Point(86, 285)
        Me.UserPassword.MaxLength = 60
        Me.UserPassword.Name = "UserPassword"
        Me.UserPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.UserPassword.Size = New System.Drawing.Size(162, 20)
        Me.UserPassword.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(28, 221)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Website"
        '
        'UserCountry
        '
        Me.UserCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UserCountry.Enabled = False
        Me.UserCountry.FormattingEnabled = True
        Me.UserCountry.Location = New System.Drawing.Point(86, 191)
        Me.UserCountry.Name = "UserCountry"
        Me.UserCountry.Size = New System.Drawing.Size(162, 24)
        Me.UserCountry.TabIndex = 3
        '
        'UserWebsite
        '
        Me.UserWebsite.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UserWebsite.Location = New System.Drawing.Point(86, 221)
        Me.UserWebsite.MaxLength = 60
        Me.UserWebsite.Name = "UserWebsite"
        Me.UserWebsite.Size = New System.Drawing.Size(162, 20)
        Me.UserWebsite.TabIndex = 4
        '
        'UserEmail
        '
        Me.UserEmail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UserEmail.Location = New System.Drawing.Point(86, 259)
        Me.UserEmail.MaxLength = 60
        Me.UserEmail.Name = "UserEmail"
        Me.UserEmail.Size = New System.Drawing.Size(162, 20)
        Me.UserEmail.TabIndex = 5
        '
        'UserCompany
        '
        Me.UserCompany.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UserCompany.Location = New System.Drawing.Point(86, 165)
        Me.UserCompany.MaxLength = 60
        Me.UserCompany.Name = "UserCompany"
        Me.UserCompany.Size = New System.Drawing.Size(162, 20)
        Me.UserCompany.TabIndex = 2
        '
        'UserName
        '
        Me.UserName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UserName.Location = New System.Drawing.Point(86, 139)
        Me.UserName.MaxLength = 60
        Me.UserName.Name = "UserName"
        Me.UserName.Size = New System.Drawing.Size(162, 20)
        Me.UserName.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(28, 191)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Country"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(45, 259)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Email"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(22, 165)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Company"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(43, 139)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Name"
        '
        'RegisterButton
        '
        Me.RegisterButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RegisterButton.Location = New System.Drawing.Point(181, 401)
        Me.RegisterButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RegisterButton.Name = "RegisterButton"
        Me.RegisterButton.Size = New System.Drawing.Size(75, 28)
        Me.RegisterButton.TabIndex = 7
        Me.RegisterButton.Text = "Register"
        Me.RegisterButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.Location = New System.Drawing.Point(262, 401)
        Me.CloseButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(70, 28)
        Me.CloseButton.TabIndex = 8
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = UiResources.License_Thumb
        Me.PictureBox1.Location = New System.Drawing.Point(0, 371)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Padding = New System.Windows.Forms.Padding(10, 5, 3, 5)
        Me.PictureBox1.Size = New System.Drawing.Size(342, 78)
        Me.PictureBox1.TabIndex = 9
        Me.PictureBox1.TabStop = False
        '
        'RegisterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(342, 449)
        Me.Controls.Add(Me.RegisterButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.GroupBox)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "RegisterForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Renlavex Software - Register a Trial License"
        Me.GroupBox.ResumeLayout(False)
        Me.GroupBox.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents UserEmail As System.Windows.Forms.TextBox
    Friend WithEvents UserCompany As System.Windows.Forms.TextBox
    Friend WithEvents UserName As System.Windows.Forms.TextBox
    Friend WithEvents UserCountry As System.Windows.Forms.ComboBox
    Friend WithEvents UserWebsite As System.Windows.Forms.TextBox
    Friend WithEvents UserPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Description As System.Windows.Forms.RichTextBox
    Friend WithEvents RegisterButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBoxRegisteredUser As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAcceptLicense As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents LinkLabelAgreement As System.Windows.Forms.LinkLabel

End Class
