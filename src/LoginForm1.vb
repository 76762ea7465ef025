''' <summary>
''' The form gathers user and account credentials and a UI language, sharing them with Form_main
''' through that form's fields. Load reads the language from the registry, prefills the four boxes
''' and sizes the form. Setting the combo index from Load can raise the language handler, which
''' saves the choice, relabels every control and rebuilds the link URL. OK copies the boxes back and
''' calls print_connect_file before closing, Cancel ends the application, and the option checkbox
''' switches the form between two heights.
''' </summary>
Public Class LoginForm1

    ''' <summary>
    ''' Form heights in pixels; Load and the checkbox handler both choose between these two from the
    ''' checkbox state.
    ''' </summary>
    Public Const USER_LOGIN_HEIGHT As System.Int32 = 270
    Public Const ACOUNT_LOGIN_HEIGHT As System.Int32 = 420

    'Сохраняем данные авторизации
    Private Sub OK_Click(sender As System.Object, e As System.EventArgs) Handles OK.Click
        Try
            '---
            Form_main.account_user = Me.TextBox_user.Text
            Form_main.account_user_password = Me.TextBox_user_password.Text
            Form_main.db_account_name = Me.TextBox_account.Text
            Form_main.db_account_password = Me.TextBox_account_password.Text
            ' print_connect_file runs only after all four fields are copied, so it sees the values
            ' just entered; if anything throws, the message is shown and Close is skipped, leaving
            ' the form open.
            Form_main.print_connect_file()
            '---
            Me.Close()
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        ' Close followed by End stops the whole application, so cancelling login exits the program
        ' rather than returning to another form.
        Me.Close()
        End
    End Sub

    'Показываем настройки авторизации
    Private Sub LoginForm1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            '---
            ' GetValue gives Nothing for a missing value, and also while the key itself is missing, so
            ' If supplies the default.
            Form_main.gui_lang = If(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & Form_main.MY_REGISTRY_SUBKEY, "gui_lang", Nothing), "UA")
            ' Setting SelectedIndex raises SelectedIndexChanged when the index actually changes,
            ' which relabels the form and writes the language back to the registry; a stored code
            ' other than UA, EN or RU matches no test and selects nothing.
            If Form_main.gui_lang = "UA" Then
                Me.ComboBox_gui_lang.SelectedIndex = 0
            End If
            If Form_main.gui_lang = "EN" Then
                Me.ComboBox_gui_lang.SelectedIndex = 1
            End If
            If Form_main.gui_lang = "RU" Then
                Me.ComboBox_gui_lang.SelectedIndex = 2
            End If
            ' ---
            Me.Height = USER_LOGIN_HEIGHT
            ' The boxes are prefilled from whatever Form_main currently holds, and OK writes them
            ' back there.
            Me.TextBox_user.Text = Form_main.account_user
            Me.TextBox_user_password.Text = Form_main.account_user_password
            Me.TextBox_account.Text = Form_main.db_account_name
            Me.TextBox_account_password.Text = Form_main.db_account_password
            ' ---
            If Me.CheckBox_user_option.Checked Then
                Me.Height = ACOUNT_LOGIN_HEIGHT
            Else
                Me.Height = USER_LOGIN_HEIGHT
            End If
            '---
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    'Обработчик 'изменеие настроек авторизации'
    Private Sub CheckBox_option_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_user_option.CheckedChanged
        ' Runs on every toggle and repeats the sizing done in Load, so the height keeps matching
        ' the checkbox.
        If Me.CheckBox_user_option.Checked Then
            Me.Height = ACOUNT_LOGIN_HEIGHT
        Else
            Me.Height = USER_LOGIN_HEIGHT
        End If
    End Sub

    'Обработчик 'перейти по ссылке'
    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel_get_account.LinkClicked
        Try
            ' LinkData is the URL stored by the language handler; Process.Start hands it to the
            ' system's default handler, and a failure is shown in a message box.
            System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    'Обработчик 'выбор языка'
    Private Sub ComboBox_gui_lang_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox_gui_lang.SelectedIndexChanged
        Try
            '---
            If Me.ComboBox_gui_lang.SelectedIndex = 0 Then
                ' Indexes 0, 1 and 2 map to UA, EN and RU, the inverse of the mapping in Load; any
                ' other index leaves gui_lang as it was before it is saved.
                Form_main.gui_lang = "UA"
            End If
            If Me.ComboBox_gui_lang.SelectedIndex = 1 Then
                Form_main.gui_lang = "EN"
            End If
            If Me.ComboBox_gui_lang.SelectedIndex = 2 Then
                Form_main.gui_lang = "RU"
            End If
            '---
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & Form_main.MY_REGISTRY_SUBKEY, "gui_lang", Form_main.gui_lang)
            '---
            If Form_main.gui_lang = "UA" Then
                ' Each language block sets the same eleven captions, so a control that gains a
                ' caption needs a line in all three blocks.
                Me.Text = "Авторизація"
                Me.UsernameLabel.Text = "Ім'я користувача"
                Me.PasswordLabel.Text = "Пароль користувача"
                Me.CheckBox_save_account_password.Text = "Запам'ятати пароль"
                Me.CheckBox_save_user_password.Text = "Запам'ятати пароль"
                Me.OK.Text = "ТАК"
                Me.Cancel.Text = "ВІДМІНИТИ"
                Me.CheckBox_user_option.Text = "Користувач облікового запису"
                Me.Label_account.Text = "Обліковий запис"
                Me.Label_account_password.Text = "Пароль облікового запису"
                Me.LinkLabel_get_account.Text = "Отримати обліковий запис"
            End If
            If Form_main.gui_lang = "EN" Then
                Me.Text = "Authorization"
                UsernameLabel.Text = "User name"
                PasswordLabel.Text = "User password"
                Me.CheckBox_save_account_password.Text = "Remember password"
                Me.CheckBox_save_user_password.Text = "Remember password"
                Me.OK.Text = "YES"
                Me.Cancel.Text = "CANCEL"
                Me.CheckBox_user_option.Text = "User settings"
                Me.Label_account.Text = "Account"
                Me.Label_account_password.Text = "Account password"
                LinkLabel_get_account.Text = "Get account"
            End If
            If Form_main.gui_lang = "RU" Then
                Me.Text = "Авторизация"
                Me.UsernameLabel.Text = "Имя пользователя"
                Me.PasswordLabel.Text = "Пароль пользователя"
                Me.CheckBox_save_account_password.Text = "Запомнить пароль"
                Me.CheckBox_save_user_password.Text = "Запомнить пароль"
                Me.OK.Text = "ДА"
                Me.Cancel.Text = "ОТМЕНА"
                Me.CheckBox_user_option.Text = "Пользователь учетной записи"
                Me.Label_account.Text = "Учетная запись"
                Me.Label_account_password.Text = "Пароль учетной записи"
                LinkLabel_get_account.Text = "Получить учетную запись"
            End If
            '---
            Me.LinkLabel_get_account.Links.Clear()
            ' The link range spans the whole caption, whose length differs per language, so it is
            ' rebuilt each time: with EN, "Get account" gives start 0 and length 11, and the URL
            ' becomes url_server followed by index.php?lang=EN.
            LinkLabel_get_account.Links.Add(0, Me.LinkLabel_get_account.Text.Length, Form_main.url_server + "index.php?lang=" + Form_main.gui_lang)
        Catch ex As System.Exception
        End Try
    End Sub

End Class
