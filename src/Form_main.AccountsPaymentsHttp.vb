Imports MySql.Data.MySqlClient
Imports System.Net
Imports System.Text.RegularExpressions

Partial Public Class Form_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' After the box loses focus, the text is parsed as a Decimal in the current culture and
    ''' written back in normal form, e.g. "007.50" becomes "7.50". Text that cannot be parsed is
    ''' left unchanged because the exception is swallowed.
    ''' </summary>
    Private Sub TextBox_sum_Validated(sender As Object, e As EventArgs) Handles TextBox_sum.Validated  ' Проверка ввода только чисел
        Try
            TextBox_sum.Text = Decimal.Parse(TextBox_sum.Text).ToString
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new account with random passwords, finds its id by reloading the accounts grid,
    ''' then gives it a first user named admin and a starting bonus row. Controls are disabled for
    ''' the whole operation, and because the catch only shows the message, elem_anable at the end
    ''' runs on failure too.
    ''' </summary>
    Private Sub Button_add_account_Click(sender As Object, e As EventArgs) Handles Button_add_account.Click
        Dim command = New MySql.Data.MySqlClient.MySqlCommand
        Dim account_id_real As String = ""
        Dim found As Boolean = False
        ' The new account and its first user get random passwords, told to the supervisor below.
        Dim secret(11) As Byte
        ' Twelve random bytes are split into two halves of six. Six bytes encode to eight Base64
        ' characters with no padding, so each password is eight characters long.
        System.Security.Cryptography.RandomNumberGenerator.Create().GetBytes(secret)
        Dim account_password As String = Convert.ToBase64String(secret, 0, 6)
        Dim user_password As String = Convert.ToBase64String(secret, 6, 6)

        elem_disable()
        Try
            ' An empty name skips all database work and only shows the prompt in the current
            ' interface language.
            If TextBox_account.Text.Length > 0 Then
                command.Connection = conn
                command.CommandText = "INSERT INTO `accounts` (`account`, `account_password`) VALUES (@account, @account_password);"
                command.Parameters.AddWithValue("@account", TextBox_account.Text.ToString)
                command.Parameters.AddWithValue("@account_password", account_password)
                command.ExecuteNonQuery()

                ' The new account's id comes from the database, so the grid is reloaded here to
                ' make the new row visible to the search below.
                load_account_data()


                ' Each non-placeholder row whose column 0 equals the entered name counts as a
                ' match, and its column 11 is read as the id. If several rows share the name, the
                ' loop keeps going and the last one wins.
                For Each row As DataGridViewRow In DataGridView_accounts.Rows
                    If Not row.IsNewRow Then
                        ' поиск id по названию аккаунта
                        If DataGridView_accounts.Item(0, row.Index).Value.Equals(TextBox_account.Text.ToString) Then
                            account_id_real = CStr(DataGridView_accounts.Item(11, row.Index).Value)
                            found = True

                        End If
                    End If
                Next

                ' If the name was not found after reloading, no user or bonus rows are written and
                ' no password message appears, although the account row already exists.
                If found Then
                    ' добавление данных для нового аккаунта (первоначальный пользователь и настройки)
                    command.Parameters.Clear()
                    ' The cleared parameter list is refilled once and serves both inserts below.
                    ' Only the first insert uses @user_password, and both use @account_id.
                    command.Parameters.AddWithValue("@account_id", account_id_real)
                    command.Parameters.AddWithValue("@user_password", user_password)
                    command.CommandText = "INSERT INTO `users` (`user`, `user_password`, `account_id`) VALUES ('admin', @user_password, @account_id);"
                    command.ExecuteNonQuery()
                    ' Records the starting bonus as a balance change from 0 to 30, of type
                    ' 'Бонус'.
                    command.CommandText = "INSERT INTO `history_changes_balance` (`amount`, `balance_before`, `balance_after`, `type`, `account_id`) VALUES ('30','0','30','Бонус', @account_id);"
                    command.ExecuteNonQuery()

                    ' The generated passwords are shown only in this message, with one line per
                    ' supported language. Any other gui_lang value shows nothing.
                    If gui_lang = "UA" Then MsgBox("Додано новий обліковий запис """ + TextBox_account.Text.ToString + """, пароль " + account_password + ", користувач admin, пароль " + user_password + ".")
                    If gui_lang = "RU" Then MsgBox("Добавлена новая учетная запись """ + TextBox_account.Text.ToString + """, пароль " + account_password + ", пользователь admin, пароль " + user_password + ".")
                    If gui_lang = "EN" Then MsgBox("Added a new account """ + TextBox_account.Text.ToString + """, password " + account_password + ", user admin, password " + user_password + ".")

                End If
                ' Reloaded again so the grid reflects the state after the user and balance rows
                ' were added.
                load_account_data()
            Else
                If gui_lang = "UA" Then MsgBox("Введіть назву нового облікового запису")
                If gui_lang = "RU" Then MsgBox("Введите название новой учетной записи")
                If gui_lang = "EN" Then MsgBox("Enter a name for the new account")
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        elem_anable()
    End Sub

    ''' <summary>
    ''' Recalculates the current balance on every tick of Timer2.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        calc_current_balance()
    End Sub

    ''' <summary>
    ''' Widens the detail tab control and both browser views by 608 pixels at the minimum X
    ''' position, then narrows them by the same amount at the normal X position. The net result is
    ''' the original widths, with the control placed at TABCONTROL_DETAL_X_NORMAL.
    ''' </summary>
    Private Sub CheckBox_map_max_CheckedChanged(sender As Object, e As EventArgs)
        Try
            TabControl_detal.Location = New Point(TABCONTROL_DETAL_X_MIN, TABCONTROL_DETAL_Y)
            TabControl_detal.Width += 608
            WebBrowser1.Width += 608
            WebView21.Width += 608
            TabControl_detal.Location = New Point(TABCONTROL_DETAL_X_NORMAL, TABCONTROL_DETAL_Y)
            WebBrowser1.Width -= 608
            WebView21.Width -= 608
            TabControl_detal.Width -= 608
        Catch ex As Exception

        End Try


    End Sub

    Private Sub Button_balance_query_Click(sender As Object, e As EventArgs) Handles Button_balance_query.Click
        load_balance_data()
    End Sub

    ''' <summary>
    ''' Toggling this option reloads the collected data at once, even during startup, unlike
    ''' CheckBox_without_notification, which waits for startup to end.
    ''' </summary>
    Private Sub CheckBox_collected_text_modify_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_collected_text_modify.CheckedChanged
        load_collected_data()
    End Sub

    Private Sub ОповещениеToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ОповещениеToolStripMenuItem.Click
        ' Switches to the fifth tab (index 4) and clears the wide-view option.
        TabControl1.SelectedIndex = 4
        CheckBox_wide.Checked = False
    End Sub

    Private Sub ComboBox_notification_object_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_notification_object.SelectedIndexChanged
        Try
            ' The device-code combo holds a list parallel to the object combo, so selecting the
            ' same index keeps the object's device code in step.
            ComboBox_notification_device_code.SelectedIndex = ComboBox_notification_object.SelectedIndex


            ' The sensor list is reloaded only after startup has finished; during startup it is
            ' left as it is.
            If startup = False Then load_sensor_list()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBox_notification_sensor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_notification_sensor.SelectedIndexChanged
        Try
            If startup = False Then
                ' The sensor-id combo is kept parallel to the sensor names by index in the same
                ' way, but only once startup is over.
                ComboBox_notification_sensor_id.SelectedIndex = ComboBox_notification_sensor.SelectedIndex
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button_add_notification_Click(sender As Object, e As EventArgs) Handles Button_add_notification.Click  ' добавление оповещения в БД
        Dim command = New MySql.Data.MySqlClient.MySqlCommand
        Try
            ' Index 0 in both the object and sensor combos counts as no selection, so the entry at
            ' that position can never be saved as a notification.
            If ComboBox_notification_object.SelectedIndex = 0 Then
                If gui_lang = "UA" Then MsgBox("Необхідно вказати об'єкт")
                If gui_lang = "RU" Then MsgBox("Необходимо выбрать объект")
                If gui_lang = "EN" Then MsgBox("Select an object")
            Else
                If ComboBox_notification_sensor.SelectedIndex = 0 Then
                    If gui_lang = "UA" Then MsgBox("Необхідно вказати джерело сповіщення")
                    If gui_lang = "RU" Then MsgBox("Необходимо выбрать источник оповещения")
                    If gui_lang = "EN" Then MsgBox("Select a source warning")
                Else
                    ' The row stores the displayed texts of all four combos, the current account
                    ' id and the interface language. The notification grid is then reloaded to
                    ' show it.
                    command.Connection = conn
                    command.CommandText = "INSERT INTO `notification` (`name`, `device_code`, `sensor`, `sensor_id`, `account_id`, `lang`) VALUES (@name, @device_code, @sensor, @sensor_id, @account_id, @lang);"
                    command.Parameters.AddWithValue("@name", ComboBox_notification_object.Text)
                    command.Parameters.AddWithValue("@device_code", ComboBox_notification_device_code.Text)
                    command.Parameters.AddWithValue("@sensor", ComboBox_notification_sensor.Text)
                    command.Parameters.AddWithValue("@sensor_id", ComboBox_notification_sensor_id.Text)
                    command.Parameters.AddWithValue("@account_id", CStr(account_id))
                    command.Parameters.AddWithValue("@lang", gui_lang)
                    command.ExecuteNonQuery()

                    load_notification_data()

                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub CheckBox_without_notification_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_without_notification.CheckedChanged
        If startup = False Then load_collected_data()
    End Sub

    Private Sub LinkLabel_payment_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel_payment.LinkClicked

    End Sub

    ''' <summary>
    ''' Creates a payment record marked 'in process' for the entered amount. It then opens the
    ''' payment page in the default browser, passing the record's id, account name, amount, payment
    ''' type index and language as query parameters.
    ''' </summary>
    Private Sub Button_invoice_Click(sender As Object, e As EventArgs) Handles Button_invoice.Click
        Dim command = New MySql.Data.MySqlClient.MySqlCommand
        Dim id As Integer

        Try
            command.Connection = conn
            command.CommandText = "INSERT INTO `payment` ( `amount`, `status`, `account_id`) VALUES (@amount,'in process',@account_id); commit;"
            command.Parameters.AddWithValue("@amount", TextBox_amount.Text)
            command.Parameters.AddWithValue("@account_id", CStr(account_id))
            ' If the insert statement yields no value, CInt turns it into 0, which sends control
            ' to the lookup below.
            id = CInt(command.ExecuteScalar)

            If id = 0 Then
                ' In that case the highest payment id for this account is taken as the new
                ' record's id. A reader with no rows leaves id at 0.
                command.CommandText = "SELECT max(id) from `payment` where account_id = @account_id;"
                Dim command_reader = command.ExecuteReader()
                While command_reader.Read
                    id = CInt(command_reader.GetValue(0))
                End While
                command_reader.Close()
            End If


            ' The link's data is replaced with the freshly built address, so the label and the
            ' browser launch use the same URL. The link spans the whole label text.
            LinkLabel_payment.Links.Clear()
            LinkLabel_payment.Links.Add(0, LinkLabel_payment.Text.Length, url_server & "payments.php?id=" & CStr(id) & "&account=" & account_name & "&sum=" & TextBox_amount.Text & "&type=" & CStr(ComboBox_payment_type.SelectedIndex) & "&lang=" & gui_lang)
            Process.Start(LinkLabel_payment.Links(0).LinkData.ToString())


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a POST with no body to an http address and returns the whole response as text. Any
    ''' other scheme, and any failure while building the request or reading the response, returns
    ''' Nothing.
    ''' </summary>
    Function ReturnOmeglePOST(ByVal URL As String) As String

        Try
            Dim SentInfo As Uri = New Uri(URL)
            If SentInfo.Scheme = Uri.UriSchemeHttp Then
                Dim oHttpRequest As HttpWebRequest = CType(WebRequest.Create(SentInfo), HttpWebRequest)
                oHttpRequest.Method = "POST"
                Using oHttpResponse As HttpWebResponse = CType(oHttpRequest.GetResponse(), HttpWebResponse)
                Dim oSR As System.IO.StreamReader = New System.IO.StreamReader(oHttpResponse.GetResponseStream())
                Dim html As String = oSR.ReadToEnd()
                oHttpResponse.Close()
                Return html
                End Using

            End If
        Catch ex As Exception
            ' Catch all exceptions including: URL not found, invalid syntax, etc.
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Works like ReturnOmeglePOST but uses GET. Failures and non-http schemes return the string
    ''' "FAIL" instead of Nothing, so callers must check for that text.
    ''' </summary>
    Function ReturnOmegleGET(ByVal URL As String) As String

        Try
            Dim SentInfo As Uri = New Uri(URL)
            If SentInfo.Scheme = Uri.UriSchemeHttp Then
                'Of course we will use HTTP
                Dim oHttpRequest As HttpWebRequest = CType(WebRequest.Create(SentInfo), HttpWebRequest)
                oHttpRequest.Method = "GET"
                ' The Using block disposes the response even if reading the stream throws; the
                ' explicit Close before returning has the same effect.
                Using oHttpResponse As HttpWebResponse = CType(oHttpRequest.GetResponse(), HttpWebResponse)
                Dim oSR As System.IO.StreamReader = New System.IO.StreamReader(oHttpResponse.GetResponseStream())
                Dim html As String = oSR.ReadToEnd()
                oHttpResponse.Close()
                Return html
                End Using
            End If
        Catch ex As Exception
            ' Catch all exceptions including: URL not found, invalid syntax, etc.
        End Try
        Return "FAIL"
    End Function

    ''' <summary>
    ''' Allows only digits; the pattern ^\d*$ also accepts an empty box. Any other character, e.g.
    ''' "12a" or "-5", replaces the whole text with "30" and shows a message in the current
    ''' language. Setting the text raises this event again, but "30" matches, so it does not repeat.
    ''' </summary>
    Private Sub TextBox_amount_TextChanged(sender As Object, e As EventArgs) Handles TextBox_amount.TextChanged  ' проверка на ввод только положительных целых чисел
        Try
            Dim txtbox As TextBox = CType(sender, TextBox)
            Dim mess As String = ""

            If Not System.Text.RegularExpressions.Regex.IsMatch(txtbox.Text, "^\d*$") Then
                TextBox_amount.Text = "30"
                If gui_lang = "UA" Then mess = "ВВЕДІТЬ ЦІЛЕ ЧИСЛО В ГРИВНЯХ"
                If gui_lang = "RU" Then mess = "ВВЕДИТЕ ЦЕЛОЕ ЧИСЛО В ГРИВНАХ"
                If gui_lang = "EN" Then mess = "Enter an integer in UAH"
                MsgBox(mess)

            End If

        Catch ex As Exception

        End Try


    End Sub

End Class
