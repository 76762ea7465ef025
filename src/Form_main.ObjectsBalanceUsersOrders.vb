' Loads the objects, balance, users, patrol and notification-sensor views of the main form from
' MySQL, each limited to the current account_id, and localizes grid headers for UA, RU or EN. The
' grid loaders share one pattern: they disable the controls and raise a refresh flag, build an
' adapter, fill a DataTable and bind it, set headers, then lock and hide id columns. A second Try
' colors rows, re-enables the controls and clears the flag, even after the first part failed. The
' objects, users and patrol loaders all assign the shared adapter field da_, so it refers to
' whichever of them ran last, while balance uses its own da_b. load_nariad_data copies the date
' pickers into from_date and to_date, and load_balance_data and load_sensor_list read those fields
' without reading the pickers again.
Imports MySql.Data.MySqlClient

Partial Public Class Form_main
    Inherits Form

    '------------------------------------------------------------------------------------------------------------------
    ' vkladka objects
    '------------------------------------------------------------------------------------------------------------------

    Private Sub load_object_data()
        Try
            elem_disable()
            Button_object_save.BackColor = button_color
            ' object_refresh stays True for the whole load and is cleared only at the end of the
            ' second Try below.
            object_refresh = True
            Dim dt As New DataTable
            Dim sql, user_filter As String
            sql = ""

            user_filter = ""
            If user_profile.admin = True Then
                user_filter = ""
            Else
                user_filter = " and (user like @account_user) "
            End If

            ' The header and column code below addresses columns by position in this select list.
            ' Here out_of_sevice is index 0, is_blocked is 4, user is 13, account_id is 14,
            ' object_id is 15 and groups is 16, so reordering the list shifts every label and
            ' lock. At most 1000 objects are returned, sorted by name.
            sql = "SELECT out_of_sevice, name, description, device_code, is_blocked, contacts, notes, lon, lat, color, device_phone, device_password, odometer, user, account_id, object_id, groups FROM objects where (account_id=" + account_id.ToString + ") " + user_filter + " order by name limit 1000"

            da_ = New MySqlDataAdapter(sql, conn)
            da_.SelectCommand.Parameters.AddWithValue("@account_user", "%" + account_user + "%")
            ' Constructing a MySqlCommandBuilder on the adapter registers it to generate INSERT,
            ' UPDATE and DELETE commands from the select, so the unused local variable still
            ' matters. Without the obj permission the adapter has only its select command and
            ' cannot write changes back.
            If user_profile.obj = True Then
                Dim builder As New MySqlCommandBuilder(da_)
            End If

            da_.Fill(dt)
            DataGridView_objects_data.Enabled = False
            DataGridView_objects_data.DataSource = dt
            DataGridView_objects_data.Enabled = True

            ' Headers are set only for UA, RU and EN. With any other gui_lang the grid keeps the
            ' raw column names from the query. Columns 13 to 16 are labeled only through USER_COL
            ' and index 16.
            If gui_lang = "UA" Then
                DataGridView_objects_data.Columns(0).HeaderText = "Блокувати"
                DataGridView_objects_data.Columns(1).HeaderText = "Об'єкт"
                DataGridView_objects_data.Columns(2).HeaderText = "Опис"
                DataGridView_objects_data.Columns(3).HeaderText = "Код приладу"
                DataGridView_objects_data.Columns(4).HeaderText = "ВИМКНУТИ відображення подій"
                DataGridView_objects_data.Columns(5).HeaderText = "Контакти"
                DataGridView_objects_data.Columns(6).HeaderText = "Нотатки"
                DataGridView_objects_data.Columns(7).HeaderText = "Довгота, гр"
                DataGridView_objects_data.Columns(8).HeaderText = "Широта, гр"
                DataGridView_objects_data.Columns(9).HeaderText = "Колір"
                DataGridView_objects_data.Columns(10).HeaderText = "Номер SIM-карти приладу"
                DataGridView_objects_data.Columns(11).HeaderText = "Секретний код приладу"
                DataGridView_objects_data.Columns(12).HeaderText = "Одометер"
                DataGridView_objects_data.Columns(USER_COL).HeaderText = "Користувачі"
                DataGridView_objects_data.Columns(16).HeaderText = "Групи"
            End If
            If gui_lang = "RU" Then
                DataGridView_objects_data.Columns(0).HeaderText = "Блокировать"
                DataGridView_objects_data.Columns(1).HeaderText = "Объект"
                DataGridView_objects_data.Columns(2).HeaderText = "Описание"
                DataGridView_objects_data.Columns(3).HeaderText = "Код прибора"
                DataGridView_objects_data.Columns(4).HeaderText = "ВЫКЛЮЧИТЬ отображение событий"
                DataGridView_objects_data.Columns(5).HeaderText = "Контакты"
                DataGridView_objects_data.Columns(6).HeaderText = "Заметки"
                DataGridView_objects_data.Columns(7).HeaderText = "Долгота, гр"
                DataGridView_objects_data.Columns(8).HeaderText = "Широта, гр"
                DataGridView_objects_data.Columns(9).HeaderText = "Цвет"
                DataGridView_objects_data.Columns(10).HeaderText = "Номер SIM-карты прибора"
                DataGridView_objects_data.Columns(11).HeaderText = "Секретный код прибора"
                DataGridView_objects_data.Columns(12).HeaderText = "Одометер"
                DataGridView_objects_data.Columns(USER_COL).HeaderText = "Пользователи"
                DataGridView_objects_data.Columns(16).HeaderText = "Группы"
            End If
            If gui_lang = "EN" Then
                DataGridView_objects_data.Columns(0).HeaderText = "Block"
                DataGridView_objects_data.Columns(1).HeaderText = "Object"
                DataGridView_objects_data.Columns(2).HeaderText = "Description"
                DataGridView_objects_data.Columns(3).HeaderText = "Device ID"
                DataGridView_objects_data.Columns(4).HeaderText = "Disable the display of events"
                DataGridView_objects_data.Columns(5).HeaderText = "Contacts"
                DataGridView_objects_data.Columns(6).HeaderText = "Notes"
                DataGridView_objects_data.Columns(7).HeaderText = "Longitude, degree"
                DataGridView_objects_data.Columns(8).HeaderText = "Latitude, degree"
                DataGridView_objects_data.Columns(9).HeaderText = "Color"
                DataGridView_objects_data.Columns(10).HeaderText = "Device's phone"
                DataGridView_objects_data.Columns(11).HeaderText = "Device's secret code"
                DataGridView_objects_data.Columns(12).HeaderText = "Odometer"
                DataGridView_objects_data.Columns(USER_COL).HeaderText = "Users"
                DataGridView_objects_data.Columns(16).HeaderText = "Groups"
            End If
            ' Only admins may edit the users column. For everyone else it is read-only, though it
            ' is still shown.
            If user_profile.admin = True Then
                DataGridView_objects_data.Columns(USER_COL).ReadOnly = False
            Else
                DataGridView_objects_data.Columns(USER_COL).ReadOnly = True
            End If
            ' account_id and object_id stay in the table but are locked and hidden.
            DataGridView_objects_data.Columns(ACCOUNT_ID_COL).ReadOnly = True
            ' Index 15 is object_id in the select list, so both ids end up locked and hidden.
            DataGridView_objects_data.Columns(15).ReadOnly = True

            DataGridView_objects_data.Columns(ACCOUNT_ID_COL).Visible = False
            DataGridView_objects_data.Columns(15).Visible = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Separate Try, so do_objects_color, elem_anable and the reset of object_refresh still run
        ' when the load above threw. The Catch above shows the error and leaves the later column
        ' settings undone.
        Try
            ' Exceptions here are swallowed with no message. If do_objects_color throws,
            ' elem_anable and the reset of object_refresh are skipped as well.
            do_objects_color()
            elem_anable()
            object_refresh = False
        Catch ex As Exception

        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------------
    ' vkladka balance
    '------------------------------------------------------------------------------------------------------------------

    ''' <summary>
    ''' The current balance is balance_after of the account's history row with the highest id.
    ''' </summary>
    Private Sub calc_current_balance()
        Try
            Dim command As New MySqlCommand("SELECT balance_after FROM history_changes_balance WHERE account_id=@account_id ORDER BY id DESC LIMIT 1", conn)
            ' LIMIT 1 with ORDER BY id DESC picks the newest row by id, not by operation_date.
            command.Parameters.AddWithValue("@account_id", account_id)
            Using reader As MySqlDataReader = command.ExecuteReader()
                ' If the account has no history rows, Read returns False and current_balance keeps
                ' the value it had before. The same happens when the query throws, because the
                ' Catch is empty.
                If reader.Read() Then current_balance = reader.GetDouble(0)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes current_balance first, then lists up to 10000 balance history rows with
    ''' operation_date no later than to_date, newest id first. There is no lower date bound, so all
    ''' earlier history is included. The adapter goes into da_b, which leaves da_ untouched, and no
    ''' command builder is attached.
    ''' </summary>
    Private Sub load_balance_data()
        Try
            calc_current_balance()
            Dim dt As New DataTable
            Dim sql As String
            ' sms_num is aliased to SMS and sits at index 7. The header code below labels only
            ' indices 0 to 6, so that column keeps the header SMS in every language.
            sql = "SELECT operation_date,balance_after,balance_before,amount,type,notes,description, sms_num as SMS FROM history_changes_balance where (operation_date <= @to_date)  and (account_id=" + account_id.ToString + ") order by id desc limit 10000"
            da_b = New MySqlDataAdapter(sql, conn)
            ' to_date is the shared field last assigned in load_nariad_data, not a fresh read of
            ' DateTimePicker_to.
            da_b.SelectCommand.Parameters.AddWithValue("@to_date", to_date)
            da_b.Fill(dt)
            DataGridView_balance.Enabled = False
            DataGridView_balance.DataSource = dt
            DataGridView_balance.Enabled = True
            If gui_lang = "UA" Then
                DataGridView_balance.Columns(0).HeaderText = "Час операції"
                DataGridView_balance.Columns(1).HeaderText = "Поточний баланс, грн"
                DataGridView_balance.Columns(2).HeaderText = "Баланс до операції, грн"
                DataGridView_balance.Columns(3).HeaderText = "Сума операції, грн"
                DataGridView_balance.Columns(4).HeaderText = "Тип операції"
                DataGridView_balance.Columns(5).HeaderText = "Примітка"
                DataGridView_balance.Columns(6).HeaderText = "Опис"
            End If
            If gui_lang = "RU" Then
                DataGridView_balance.Columns(0).HeaderText = "Время операции"
                DataGridView_balance.Columns(1).HeaderText = "Текущий баланс, грн"
                DataGridView_balance.Columns(2).HeaderText = "Баланс до операции, грн"
                DataGridView_balance.Columns(3).HeaderText = "Сумма операции, грн"
                DataGridView_balance.Columns(4).HeaderText = "Тип операции"
                DataGridView_balance.Columns(5).HeaderText = "Примечание"
                DataGridView_balance.Columns(6).HeaderText = "Описание"
            End If
            If gui_lang = "EN" Then
                DataGridView_balance.Columns(0).HeaderText = "Transaction time"
                DataGridView_balance.Columns(1).HeaderText = "Current balance, UAH"
                DataGridView_balance.Columns(2).HeaderText = "Balance before transaction, UAH"
                DataGridView_balance.Columns(3).HeaderText = "Transaction amount, UAH"
                DataGridView_balance.Columns(4).HeaderText = "Transaction's type"
                DataGridView_balance.Columns(5).HeaderText = "Notes"
                DataGridView_balance.Columns(6).HeaderText = "Description"
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    '------------------------------------------------------------------------------------------------------------------
    ' vkladka admin
    '------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Only admins get the users table, editable and always with a command builder. Everyone else
    ''' has the grid and save button hidden.
    ''' </summary>
    Private Sub load_admin_data()
        ' Because the Catch below is empty, a failed query for admins gives no message, and the
        ' grid keeps whatever it showed before.
        Try
            elem_disable()
            Button_admin_save.BackColor = button_color
            admin_refresh = True
            If user_profile.admin = True Then
                Dim dt As New DataTable
                Dim sql As String
                ' Columns 9 (user_id) and 10 (account_id) are the ones locked and hidden further
                ' down. Index 8 is the admin flag that the second Try uses for row coloring.
                sql = "SELECT user,user_password,object,nariad,report,notification,export,map,admin,user_id,account_id FROM users where (account_id=" + account_id.ToString + ") order by user_id limit 1000"
                da_ = New MySqlDataAdapter(sql, conn)
                ' The builder is attached whenever the user is an admin, so every admin gets an
                ' adapter that can write users back. No separate permission flag is checked here.
                Dim builder As New MySqlCommandBuilder(da_)
                Button_admin_save.Enabled = True
                DataGridView_admin.ReadOnly = False
                Button_admin_save.Visible = True
                DataGridView_admin.Visible = True
                da_.Fill(dt)
                DataGridView_admin.Enabled = False
                DataGridView_admin.DataSource = dt
                DataGridView_admin.Enabled = True
                If gui_lang = "UA" Then
                    DataGridView_admin.Columns(0).HeaderText = "Користувач"
                    DataGridView_admin.Columns(1).HeaderText = "Пароль"
                    DataGridView_admin.Columns(2).HeaderText = "Об'єкт"
                    DataGridView_admin.Columns(3).HeaderText = "Наряд"
                    DataGridView_admin.Columns(4).HeaderText = "Звіт"
                    DataGridView_admin.Columns(5).HeaderText = "Сповіщення"
                    DataGridView_admin.Columns(6).HeaderText = "Експорт"
                    DataGridView_admin.Columns(7).HeaderText = "Карта"
                    DataGridView_admin.Columns(8).HeaderText = "Адмін"
                End If
                If gui_lang = "RU" Then
                    DataGridView_admin.Columns(0).HeaderText = "Пользователь"
                    DataGridView_admin.Columns(1).HeaderText = "Пароль"
                    DataGridView_admin.Columns(2).HeaderText = "Объект"
                    DataGridView_admin.Columns(3).HeaderText = "Наряд"
                    DataGridView_admin.Columns(4).HeaderText = "Отчет"
                    DataGridView_admin.Columns(5).HeaderText = "Оповещение"
                    DataGridView_admin.Columns(6).HeaderText = "Экспорт"
                    DataGridView_admin.Columns(7).HeaderText = "Карта"
                    DataGridView_admin.Columns(8).HeaderText = "Админ"
                End If
                If gui_lang = "EN" Then
                    DataGridView_admin.Columns(0).HeaderText = "User"
                    DataGridView_admin.Columns(1).HeaderText = "Password"
                    DataGridView_admin.Columns(2).HeaderText = "Object"
                    DataGridView_admin.Columns(3).HeaderText = "Order"
                    DataGridView_admin.Columns(4).HeaderText = "Report"
                    DataGridView_admin.Columns(5).HeaderText = "Notification"
                    DataGridView_admin.Columns(6).HeaderText = "Export"
                    DataGridView_admin.Columns(7).HeaderText = "Map"
                    DataGridView_admin.Columns(8).HeaderText = "Admin"

                End If
                DataGridView_admin.Columns(9).ReadOnly = True
                DataGridView_admin.Columns(10).ReadOnly = True
                DataGridView_admin.Columns(9).Visible = False
                DataGridView_admin.Columns(10).Visible = False
            Else
                ' For non-admins only the visibility changes. The grid's existing DataSource and
                ' the da_ adapter set by another loader stay as they were.
                Button_admin_save.Visible = False
                DataGridView_admin.Visible = False

            End If

        Catch ex As Exception

        End Try
        Try
            ' This loop runs for non-admins too, over whatever rows the hidden grid still holds.
            ' The new-row placeholder is skipped because its cells hold no data.
            For Each row As DataGridViewRow In DataGridView_admin.Rows
                If Not row.IsNewRow Then
                    ' The cell value is converted to Boolean directly, so admin rows turn yellow.
                    ' A value that cannot convert throws, and the empty Catch then also skips
                    ' elem_anable and the admin_refresh reset.
                    If DataGridView_admin.Item(8, row.Index).Value Then
                        DataGridView_admin.Rows(row.Index).DefaultCellStyle.BackColor = Color.Yellow
                    End If
                End If
            Next
            elem_anable()
            admin_refresh = False
        Catch ex As Exception

        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------------
    ' vkladka nariad
    '------------------------------------------------------------------------------------------------------------------


    Private Sub load_nariad_data()
        Try
            elem_disable()
            Button_nariad_save.BackColor = button_color
            nariad_refresh = True
            ' from_date and to_date are taken from the pickers' Text here. These shared fields are
            ' also what load_balance_data and load_sensor_list read later.
            from_date = DateTimePicker_from.Text
            to_date = DateTimePicker_to.Text
            Dim dt As New DataTable
            Dim sql As String

            ' Both date bounds on open_time are inclusive. At most 5000 patrols are returned,
            ' newest patrol_id first, and only for this account.
            sql = "SELECT p.open_time, p.object_name, p.open_notes, p.is_closed, p.close_time, p.close_notes, p.open_user, p.close_user, p.patrol_id, p.account_id FROM patrols p where (p.open_time >= @from_date) and (p.open_time <= @to_date) and (p.account_id=" + account_id.ToString + ") order by p.patrol_id desc limit 5000"
            da_ = New MySqlDataAdapter(sql, conn)
            da_.SelectCommand.Parameters.AddWithValue("@from_date", from_date)
            da_.SelectCommand.Parameters.AddWithValue("@to_date", to_date)
            ' The builder, and with it the ability to write edits back through da_, is attached
            ' only when the profile has the nariad permission. Otherwise the grid can be edited on
            ' screen, but the adapter has no update command.
            If user_profile.nariad = True Then
                Dim builder As New MySqlCommandBuilder(da_)
            End If
            da_.Fill(dt)
            DataGridView_nariad_data.Enabled = False
            DataGridView_nariad_data.DataSource = dt
            DataGridView_nariad_data.Enabled = True
            If gui_lang = "UA" Then
                DataGridView_nariad_data.Columns(0).HeaderText = "Час створення"
                DataGridView_nariad_data.Columns(1).HeaderText = "Об'єкт"
                DataGridView_nariad_data.Columns(2).HeaderText = "Причина відкриття"
                DataGridView_nariad_data.Columns(3).HeaderText = "Закриття наряду"
                DataGridView_nariad_data.Columns(4).HeaderText = "Час закриття"
                DataGridView_nariad_data.Columns(5).HeaderText = "Причина закриття"
                DataGridView_nariad_data.Columns(6).HeaderText = "Вікрив користувач"
                DataGridView_nariad_data.Columns(7).HeaderText = "Закрив користувач"
            End If
            If gui_lang = "RU" Then
                DataGridView_nariad_data.Columns(0).HeaderText = "Время создания"
                DataGridView_nariad_data.Columns(1).HeaderText = "Объект"
                DataGridView_nariad_data.Columns(2).HeaderText = "Причина открытия"
                DataGridView_nariad_data.Columns(3).HeaderText = "Закрытие наряда"
                DataGridView_nariad_data.Columns(4).HeaderText = "Время закрытия"
                DataGridView_nariad_data.Columns(5).HeaderText = "Причина закрытия"
                DataGridView_nariad_data.Columns(6).HeaderText = "Открыл пользователь"
                DataGridView_nariad_data.Columns(7).HeaderText = "Закрыл пользователь"
            End If
            If gui_lang = "EN" Then
                DataGridView_nariad_data.Columns(0).HeaderText = "Time of creation"
                DataGridView_nariad_data.Columns(1).HeaderText = "Object"
                DataGridView_nariad_data.Columns(2).HeaderText = "Reason for opening"
                DataGridView_nariad_data.Columns(3).HeaderText = "Close order"
                DataGridView_nariad_data.Columns(4).HeaderText = "Closing time"
                DataGridView_nariad_data.Columns(5).HeaderText = "Reason for closing"
                DataGridView_nariad_data.Columns(6).HeaderText = "Opened by user"
                DataGridView_nariad_data.Columns(7).HeaderText = "Closed by user"

            End If
            ' After these locks, only columns 2 (open_notes), 3 (is_closed) and 5 (close_notes)
            ' stay editable. Index 8 (patrol_id) and index 9 (account_id) are also hidden.
            DataGridView_nariad_data.Columns(0).ReadOnly = True
            DataGridView_nariad_data.Columns(1).ReadOnly = True
            DataGridView_nariad_data.Columns(4).ReadOnly = True
            DataGridView_nariad_data.Columns(6).ReadOnly = True
            DataGridView_nariad_data.Columns(7).ReadOnly = True
            DataGridView_nariad_data.Columns(8).ReadOnly = True
            DataGridView_nariad_data.Columns(9).ReadOnly = True

            DataGridView_nariad_data.Columns(8).Visible = False
            DataGridView_nariad_data.Columns(9).Visible = False

        Catch ex As Exception

        End Try
        Try
            For Each row As DataGridViewRow In DataGridView_nariad_data.Rows
                If Not row.IsNewRow Then
                    ' Patrols whose is_closed value converts to False get only their column-3 cell
                    ' colored red, not the whole row. A value that cannot convert throws, and the
                    ' empty Catch skips elem_anable and the nariad_refresh reset.
                    If Not DataGridView_nariad_data.Item(3, row.Index).Value Then
                        DataGridView_nariad_data.Item(3, row.Index).Style.BackColor = Color.Red
                    End If
                End If
            Next
            elem_anable()
            nariad_refresh = False
        Catch ex As Exception

        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------------
    ' vkladka notification
    '------------------------------------------------------------------------------------------------------------------

    Private Sub load_sensor_list()
        ' Fills two lists whose entries pair by index. ComboBox_notification_sensor holds display
        ' names and ComboBox_notification_sensor_id holds ids. Index 0 is a placeholder, index 1
        ' is connection control with id "1", index 2 is the text filter with id "2", and then come
        ' sensors from the query.
        Dim sql As String = ""
        Dim device_code As String = ""
        Dim cmd2 As New MySqlCommand
        Try
            ComboBox_notification_sensor.Items.Clear()
            ' If gui_lang is not UA, RU or EN, the name list gets no fixed entries while the id
            ' list still gets three. The query text then stays empty and fails at ExecuteReader,
            ' so the Catch shows the message and the selection reset is skipped.
            If gui_lang = "UA" Then
                ComboBox_notification_sensor.Items.Add("Виберіть джерело оповіщення")
                ComboBox_notification_sensor.Items.Add("Контроль звязку, хвилин")
                ComboBox_notification_sensor.Items.Add("Події за текстовим фільтром")
            End If
            If gui_lang = "RU" Then
                ComboBox_notification_sensor.Items.Add("Выберите источник оповещения")
                ComboBox_notification_sensor.Items.Add("Контроль связи, минут")
                ComboBox_notification_sensor.Items.Add("События по текстовому фильтру")
            End If
            If gui_lang = "EN" Then
                ComboBox_notification_sensor.Items.Add("Select the source warning")
                ComboBox_notification_sensor.Items.Add("Connection control, minutes")
                ComboBox_notification_sensor.Items.Add("Events based on text filter")
            End If
            ComboBox_notification_sensor_id.Items.Clear()
            ' The id list's placeholder is the same Russian text in every language. Only its
            ' position matters for the pairing.
            ComboBox_notification_sensor_id.Items.Add("Выберите источник оповещения")
            ComboBox_notification_sensor_id.Items.Add("1")
            ComboBox_notification_sensor_id.Items.Add("2")

            cmd2.Connection = conn
            ComboBox_notification_object.Text.ToString()
            ' device_code is the free text of the device combo box, passed as a parameter below.
            device_code = ComboBox_notification_device_code.Text.ToString
            sql = ""

            If gui_lang = "UA" Then
                sql = "select s.sensor, r.sensorid from sensors_ua s,(select DISTINCT(d.sensor_id) as sensorid FROM events_details d, (select max(res.event_id) max_id  from (select event_id, device_code from events where (insert_date >= @from_date) and (insert_date <= @to_date) and (account_id=" + account_id.ToString + ") ) res where res.device_code=@device_code ) e where (e.max_id=d.event_id) ) r where (s.sensor_id=r.sensorid) and (s.sensor_id<>84) and (s.sensor_id<>85) limit 500"
            End If
            If gui_lang = "RU" Then
                sql = "select s.sensor, r.sensorid from sensors s,(select DISTINCT(d.sensor_id) as sensorid FROM events_details d, (select max(res.event_id) max_id  from (select event_id, device_code from events where (insert_date >= @from_date) and (insert_date <= @to_date) and (account_id=" + account_id.ToString + ") ) res where res.device_code=@device_code ) e where (e.max_id=d.event_id) ) r where (s.sensor_id=r.sensorid) and (s.sensor_id<>84) and (s.sensor_id<>85) limit 500"
            End If
            If gui_lang = "EN" Then
                sql = "select s.sensor, r.sensorid from sensors_en s,(select DISTINCT(d.sensor_id) as sensorid FROM events_details d, (select max(res.event_id) max_id  from (select event_id, device_code from events where (insert_date >= @from_date) and (insert_date <= @to_date) and (account_id=" + account_id.ToString + ") ) res where res.device_code=@device_code ) e where (e.max_id=d.event_id) ) r where (s.sensor_id=r.sensorid) and (s.sensor_id<>84) and (s.sensor_id<>85) limit 500"
            End If


            ' Only the single newest event (highest event_id) of the device inside the inclusive
            ' date range, and of this account, is used, and the distinct sensors in that event's
            ' details are listed with names from the table for the language. Sensor ids 84 and 85
            ' are never listed. If the device has no event in the range, max returns NULL and only
            ' the fixed entries remain.
            If gui_lang = "UA" Then
                sql = "select s.sensor, r.sensorid from sensors_ua s,(select DISTINCT(d.sensor_id) as sensorid FROM events_details d, (select max(event_id) max_id from events where (insert_date BETWEEN @from_date and @to_date) and (device_code=@device_code) and (account_id=@account_id) ) e where (e.max_id=d.event_id) ) r where (s.sensor_id=r.sensorid) and (s.sensor_id<>84) and (s.sensor_id<>85) limit 500"
            End If
            If gui_lang = "RU" Then
                sql = "select s.sensor, r.sensorid from sensors s,(select DISTINCT(d.sensor_id) as sensorid FROM events_details d, (select max(event_id) max_id from events where (insert_date BETWEEN @from_date and @to_date) and (device_code=@device_code) and (account_id=@account_id) ) e where (e.max_id=d.event_id) ) r where (s.sensor_id=r.sensorid) and (s.sensor_id<>84) and (s.sensor_id<>85) limit 500"
            End If
            If gui_lang = "EN" Then
                sql = "select s.sensor, r.sensorid from sensors_en s,(select DISTINCT(d.sensor_id) as sensorid FROM events_details d, (select max(event_id) max_id from events where (insert_date BETWEEN @from_date and @to_date) and (device_code=@device_code) and (account_id=@account_id) ) e where (e.max_id=d.event_id) ) r where (s.sensor_id=r.sensorid) and (s.sensor_id<>84) and (s.sensor_id<>85) limit 500"
            End If
            ' The final query text is shown in RichTextBox1 before it runs.
            RichTextBox1.Text = sql

            cmd2.CommandText = sql
            ' from_date and to_date are the shared fields last set by load_nariad_data. The date
            ' range of the query therefore follows the patrol tab's pickers as of its last load.
            cmd2.Parameters.AddWithValue("@from_date", from_date)
            cmd2.Parameters.AddWithValue("@to_date", to_date)
            cmd2.Parameters.AddWithValue("@device_code", device_code)
            cmd2.Parameters.AddWithValue("@account_id", account_id)
            Using dr2 As MySqlDataReader = cmd2.ExecuteReader()

            ' Each row adds its name and its id at the same moment, so both lists grow together
            ' and index i in one still matches index i in the other.
            Do While dr2.Read
                ComboBox_notification_sensor.Items.Add(dr2.GetValue(0).ToString())
                ComboBox_notification_sensor_id.Items.Add(dr2.GetValue(1).ToString())

            Loop
            End Using
            ' Both lists are reset to their placeholder at index 0, which every successful run
            ' adds for all three languages.
            ComboBox_notification_sensor.SelectedIndex = 0
            ComboBox_notification_sensor_id.SelectedIndex = 0
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


End Class
