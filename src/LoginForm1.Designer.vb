<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginForm1
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents TextBox_user As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_user_password As System.Windows.Forms.TextBox
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoginForm1))
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.TextBox_user = New System.Windows.Forms.TextBox()
        Me.TextBox_user_password = New System.Windows.Forms.TextBox()
        Me.OK = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.CheckBox_save_account_password = New System.Windows.Forms.CheckBox()
        Me.TextBox_account_password = New System.Windows.Forms.TextBox()
        Me.TextBox_account = New System.Windows.Forms.TextBox()
        Me.Label_account_password = New System.Windows.Forms.Label()
        Me.Label_account = New System.Windows.Forms.Label()
        Me.CheckBox_user_option = New System.Windows.Forms.CheckBox()
        Me.LinkLabel_get_account = New System.Windows.Forms.LinkLabel()
        Me.ComboBox_gui_lang = New System.Windows.Forms.ComboBox()
        Me.CheckBox_save_user_password = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'UsernameLabel
        '
        Me.UsernameLabel.Location = New System.Drawing.Point(31, 241)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(134, 23)
        Me.UsernameLabel.TabIndex = 0
        Me.UsernameLabel.Text = "Имя пользователя"
        Me.UsernameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PasswordLabel
        '
        Me.PasswordLabel.Location = New System.Drawing.Point(32, 300)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(220, 23)
        Me.PasswordLabel.TabIndex = 2
        Me.PasswordLabel.Text = "Пароль пользователя"
        Me.PasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox_user
        '
        Me.TextBox_user.Location = New System.Drawing.Point(34, 267)
        Me.TextBox_user.Name = "TextBox_user"
        Me.TextBox_user.Size = New System.Drawing.Size(220, 20)
        Me.TextBox_user.TabIndex = 1
        '
        'TextBox_user_password
        '
        Me.TextBox_user_password.Location = New System.Drawing.Point(33, 326)
        Me.TextBox_user_password.Name = "TextBox_user_password"
        Me.TextBox_user_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox_user_password.Size = New System.Drawing.Size(220, 20)
        Me.TextBox_user_password.TabIndex = 3
        '
        'OK
        '
        Me.OK.Location = New System.Drawing.Point(36, 169)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(94, 23)
        Me.OK.TabIndex = 4
        Me.OK.Text = "ДА"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(156, 169)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(94, 23)
        Me.Cancel.TabIndex = 5
        Me.Cancel.Text = "ОТМЕНА"
        '
        'CheckBox_save_account_password
        '
        Me.CheckBox_save_account_password.AutoSize = True
        Me.CheckBox_save_account_password.Checked = True
        Me.CheckBox_save_account_password.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_save_account_password.Location = New System.Drawing.Point(36, 136)
        Me.CheckBox_save_account_password.Name = "CheckBox_save_account_password"
        Me.CheckBox_save_account_password.Size = New System.Drawing.Size(121, 17)
        Me.CheckBox_save_account_password.TabIndex = 6
        Me.CheckBox_save_account_password.Text = "Запомнить пароль"
        Me.CheckBox_save_account_password.UseVisualStyleBackColor = True
        '
        'TextBox_account_password
        '
        Me.TextBox_account_password.Location = New System.Drawing.Point(34, 110)
        Me.TextBox_account_password.Name = "TextBox_account_password"
        Me.TextBox_account_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox_account_password.Size = New System.Drawing.Size(220, 20)
        Me.TextBox_account_password.TabIndex = 10
        '
        'TextBox_account
        '
        Me.TextBox_account.Location = New System.Drawing.Point(34, 50)
        Me.TextBox_account.Name = "TextBox_account"
        Me.TextBox_account.Size = New System.Drawing.Size(220, 20)
        Me.TextBox_account.TabIndex = 8
        '
        'Label_account_password
        '
        Me.Label_account_password.Location = New System.Drawing.Point(30, 84)
        Me.Label_account_password.Name = "Label_account_password"
        Me.Label_account_password.Size = New System.Drawing.Size(220, 23)
        Me.Label_account_password.TabIndex = 9
        Me.Label_account_password.Text = "Пароль учетной записи"
        Me.Label_account_password.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_account
        '
        Me.Label_account.Location = New System.Drawing.Point(34, 24)
        Me.Label_account.Name = "Label_account"
        Me.Label_account.Size = New System.Drawing.Size(220, 23)
        Me.Label_account.TabIndex = 7
        Me.Label_account.Text = "Учетная запись"
        Me.Label_account.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBox_user_option
        '
        Me.CheckBox_user_option.AutoSize = True
        Me.CheckBox_user_option.Location = New System.Drawing.Point(31, 207)
        Me.CheckBox_user_option.Name = "CheckBox_user_option"
        Me.CheckBox_user_option.Size = New System.Drawing.Size(180, 17)
        Me.CheckBox_user_option.TabIndex = 11
        Me.CheckBox_user_option.Text = "Пользователь учетной записи"
        Me.CheckBox_user_option.UseVisualStyleBackColor = True
        '
        'LinkLabel_get_account
        '
        Me.LinkLabel_get_account.AutoSize = True
        Me.LinkLabel_get_account.Location = New System.Drawing.Point(71, 9)
        Me.LinkLabel_get_account.Name = "LinkLabel_get_account"
        Me.LinkLabel_get_account.Size = New System.Drawing.Size(136, 13)
        Me.LinkLabel_get_account.TabIndex = 14
        Me.LinkLabel_get_account.TabStop = True
        Me.LinkLabel_get_account.Text = "Получить учетную запись"
        '
        'ComboBox_gui_lang
        '
        Me.ComboBox_gui_lang.FormattingEnabled = True
        Me.ComboBox_gui_lang.Items.AddRange(New Object() {"UA", "EN", "RU"})
        Me.ComboBox_gui_lang.Location = New System.Drawing.Point(225, 6)
        Me.ComboBox_gui_lang.Name = "ComboBox_gui_lang"
        Me.ComboBox_gui_lang.Size = New System.Drawing.Size(42, 21)
        Me.ComboBox_gui_lang.TabIndex = 20
        '
        'CheckBox_save_user_password
        '
        Me.CheckBox_save_user_password.AutoSize = True
        Me.CheckBox_save_user_password.Checked = True
        Me.CheckBox_save_user_password.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_save_user_password.Location = New System.Drawing.Point(33, 352)
        Me.CheckBox_save_user_password.Name = "CheckBox_save_user_password"
        Me.CheckBox_save_user_password.Size = New System.Drawing.Size(121, 17)
        Me.CheckBox_save_user_password.TabIndex = 21
        Me.CheckBox_save_user_password.Text = "Запомнить пароль"
        Me.CheckBox_save_user_password.UseVisualStyleBackColor = True
        '
        'LoginForm1
        '
        Me.AcceptButton = Me.OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(289, 391)
        Me.Controls.Add(Me.CheckBox_save_user_password)
        Me.Controls.Add(Me.ComboBox_gui_lang)
        Me.Controls.Add(Me.LinkLabel_get_account)
        Me.Controls.Add(Me.CheckBox_user_option)
        Me.Controls.Add(Me.TextBox_account_password)
        Me.Controls.Add(Me.TextBox_account)
        Me.Controls.Add(Me.Label_account_password)
        Me.Controls.Add(Me.Label_account)
        Me.Controls.Add(Me.CheckBox_save_account_password)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.TextBox_user_password)
        Me.Controls.Add(Me.TextBox_user)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.UsernameLabel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LoginForm1"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Авторизация"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBox_save_account_password As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox_account_password As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_account As System.Windows.Forms.TextBox
    Friend WithEvents Label_account_password As System.Windows.Forms.Label
    Friend WithEvents Label_account As System.Windows.Forms.Label
    Friend WithEvents CheckBox_user_option As System.Windows.Forms.CheckBox
    Friend WithEvents LinkLabel_get_account As System.Windows.Forms.LinkLabel
    Friend WithEvents ComboBox_gui_lang As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox_save_user_password As System.Windows.Forms.CheckBox
End Class
