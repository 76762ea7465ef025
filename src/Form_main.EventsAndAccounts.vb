' Loads the main form's MySQL data into its grids. One part is the event list for one device or
' for every listed device. The other, for the supervisor account only, is an editable accounts
' table with a summary of devices and balance per account. A refresh click reloads every table and
' then re-runs the tab-change handler, while the timer reloads only the event list. All queries
' run on the shared conn opened by connect_to_db. load_account_data leaves its adapter in da_ with
' a command builder attached, so edits made in the accounts grid can later be written back.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json.Linq

Partial Public Class Form_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shortest parking, in seconds, that the parking/motion report counts.
    ''' </summary>
    Const MIN_STOYANKA_LEN As Integer = 120

    ''' <summary>
    ''' Opens the shared connection from the db_ settings fields. Failing to open it is treated as
    ''' fatal, so no later loader runs without a connection.
    ''' </summary>
    Private Sub connect_to_db()
        Try
            ' Closing first lets a repeat call re-open the same connection object with freshly
            ' built settings.
            If conn IsNot Nothing Then conn.Close()
            ' With pooling off, every Open makes a new physical connection. The 180-second default
            ' command timeout covers commands on this connection that set no timeout of their own,
            ' such as the wide event queries below.
            conn.ConnectionString = String.Format("server={0}; port={1}; user id={2}; password={3}; database={4}; charset=utf8; default command timeout=180; pooling=false",
                                              db_server, db_port, db_user_name, db_user_password, data_base_name)
            Try
                ' On failure the error is shown, the connection is closed, and Me.Close followed
                ' by End stops the whole application.
                conn.Open()
            Catch ex As Exception
                MsgBox(ex.Message)
                If conn IsNot Nothing Then conn.Close()
                Me.Close()
                End
            End Try

        Catch ex As Exception
            ' This outer handler only reports errors from preparing the connection and leaves the
            ' form running.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads every data set in a fixed order. Any exception silently stops the remaining loads,
    ''' because the catch below is empty.
    ''' </summary>
    Private Sub Button_refresh_Click(sender As Object, e As EventArgs) Handles Button_refresh.Click
        Try
            load_notification_data()
            load_color_data()
            load_text_data()
            load_object_data()
            load_collected_data()
            load_nariad_data()
            load_admin_data()
            load_balance_data()

            ' Only the supervisor login sees the accounts table, matching the same check inside
            ' load_account_data.
            If db_account_name.Equals(SUPERVISOR) Then
                load_account_data()
            End If
            ' The shown tab's table is loaded last, so da_ is again that grid's adapter.
            TabControl1_SelectedIndexChanged(Me, EventArgs.Empty)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing unless auto refresh is ticked, so unticking the box pauses reloading without
    ''' stopping the timer.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            If (CheckBox_auto_refresh.CheckState = CheckState.Checked) Then
                load_collected_data()
                ' Whatever interval the timer started with, from the first refresh on it fires
                ' every PERIODIC_UPDATE.
                Timer1.Interval = PERIODIC_UPDATE
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the event query from the object choice, date range and filter checkboxes, runs it,
    ''' and binds the result to the collected-data grid. It then recolours and retexts the events
    ''' and redraws the map. Controls are disabled at the start and re-enabled in the second Try
    ''' block.
    ''' </summary>
    Private Sub load_collected_data()
        Try
            elem_disable()

            Dim table As New DataTable
            Dim sql_query, sql_query_line1, sql_query_line2, sql_query_line3 As String
            Dim sql_query_line4 As String
            Dim sql_query_line5 As String
            Dim sql_query_line6 As String
            Dim sql_query_line7 As String = ""
            Dim sql_query_line_m As String
            Dim sql_query_line_m2 As String = " "
            Dim sql_query_line_res As String
            Dim row_count As Integer

            ' The pickers' displayed text is escaped and placed into the SQL, so its format
            ' decides how MySQL compares it with insert_date. The values stay in the shared
            ' from_date/to_date fields.
            from_date = MySqlHelper.EscapeString(DateTimePicker_from.Text)
            to_date = MySqlHelper.EscapeString(DateTimePicker_to.Text)

            sql_query_line4 = ""
            sql_query_line5 = ""

            ' Index 0 of the object box means all objects. Item 0 of the device-code list is
            ' skipped, so only items 1 onward are used as codes.
            If ComboBox_object.SelectedIndex = 0 Then
                sql_query_line7 = " ("
                sql_query_line2 = " ("
                sql_query_line1 = " (e.device_code IN ("
                ' Example with device-code items [prompt, A1, B2] (Count 3): line2 ends up as " (
                ' e.device_code='A1' or  e.device_code='B2' ) and ", and line7 is the same with
                ' the alias f.
                For i As Integer = 1 To ComboBox_object_device_code.Items.Count - 1
                    sql_query_line1 = sql_query_line1 & "'" & MySqlHelper.EscapeString(ComboBox_object_device_code.Items.Item(i).ToString) & "'"
                    If i < (ComboBox_object_device_code.Items.Count - 1) Then
                        sql_query_line1 = sql_query_line1 & ","
                        sql_query_line2 = sql_query_line2 & " e.device_code='" & MySqlHelper.EscapeString(ComboBox_object_device_code.Items.Item(i).ToString) & "' or "
                        sql_query_line7 = sql_query_line7 & " f.device_code='" & MySqlHelper.EscapeString(ComboBox_object_device_code.Items.Item(i).ToString) & "' or "
                    Else
                        sql_query_line2 = sql_query_line2 & " e.device_code='" & MySqlHelper.EscapeString(ComboBox_object_device_code.Items.Item(i).ToString) & "' "
                        sql_query_line7 = sql_query_line7 & " f.device_code='" & MySqlHelper.EscapeString(ComboBox_object_device_code.Items.Item(i).ToString) & "' "
                    End If
                Next

                ' When the list holds only item 0, a fixed literal code is added so that the IN
                ' list and the OR groups are never empty, since empty groups would make the SQL
                ' invalid.
                If ComboBox_object_device_code.Items.Count = 1 Then
                    sql_query_line1 = sql_query_line1 & "'fuck'"
                    sql_query_line2 = sql_query_line2 & "e.device_code='fuck'"
                    sql_query_line7 = sql_query_line7 & "f.device_code='fuck'"
                End If
                sql_query_line1 = sql_query_line1 & ")  ) and "
                sql_query_line2 = sql_query_line2 & ") and "
                sql_query_line7 = sql_query_line7 & ") and "

                ' The IN clause is blanked here. The device filter that reaches the executed query
                ' is the OR group in sql_query_line2.
                sql_query_line1 = " "


                ' Builds the IN list used on the outer alias res, with the same skip of item 0 and
                ' the same literal for an empty list.
                sql_query_line_res = " res.device_code IN ("
                For i As Integer = 1 To ComboBox_object_device_code.Items.Count - 1
                    sql_query_line_res = sql_query_line_res & "'" & MySqlHelper.EscapeString(ComboBox_object_device_code.Items.Item(i).ToString) & "'"
                    If i < (ComboBox_object_device_code.Items.Count - 1) Then
                        sql_query_line_res = sql_query_line_res & ","
                    End If
                Next
                If ComboBox_object_device_code.Items.Count = 1 Then
                    sql_query_line_res = sql_query_line_res & "'fuck'"
                End If
                sql_query_line_res = sql_query_line_res & ") "

                sql_query_line4 = "SELECT res.* FROM ("
                sql_query_line5 = ") res WHERE " & sql_query_line_res
            Else
                ' Single-object branch: the selected device code becomes the only equality test,
                ' on both e and f.
                sql_query_line1 = " (e.device_code IN ('" & ComboBox_object_device_code.Text.ToString & "') ) and "
                sql_query_line1 = " "

                sql_query_line4 = "SELECT res.* FROM ("
                sql_query_line5 = ") res WHERE res.device_code='" & MySqlHelper.EscapeString(ComboBox_object_device_code.Text.ToString) & "'"

                sql_query_line2 = " (e.device_code='" & MySqlHelper.EscapeString(ComboBox_object_device_code.Text.ToString) & "') and "
                sql_query_line7 = " (f.device_code='" & MySqlHelper.EscapeString(ComboBox_object_device_code.Text.ToString) & "') and "
            End If


            ' Ticking this box removes event codes 0, 249 and 549 from the list. The last-event
            ' subquery below applies the same exclusions, so the newest event per device is also
            ' chosen without them.
            If CheckBox_without_period_event.Checked Then
                sql_query_line3 = " (e.event_code<>0) and (e.event_code<>249) and (e.event_code<>549) and "
            Else
                sql_query_line3 = " "
            End If

            ' Ticking this box drops event code 999 from the rows shown. It does not change which
            ' event counts as the newest in the last-event subquery.
            If CheckBox_without_notification.Checked Then
                sql_query_line6 = " (e.event_code<>999) and "
            Else
                sql_query_line6 = " "
            End If

            ' In last-event mode, a derived table em holds the highest event_id per device_code
            ' within the date range, and joining em.mm=e.event_id keeps one row per device. These
            ' strings end in " and " while the plain form is " where ", so the filters that follow
            ' always continue a valid WHERE.
            If CheckBox_last_event.Checked Then
                If CheckBox_without_period_event.Checked Then
                    sql_query_line_m = ", (select max(f.event_id) as mm from events f where (f.insert_date >= '" & from_date & "') and (f.insert_date <= '" & to_date & "') and (f.account_id=" & account_id & ")  and (f.event_code<>300) and (f.event_code<>0) and (f.event_code<>249) and (f.event_code<>549) group by f.device_code) em where (em.mm=e.event_id) and "
                    ' This variant limits the subquery by the f-device OR group instead of
                    ' account_id. Together with the exclusions it also skips event code 300, so
                    ' the newest event chosen is never a 300 event.
                    sql_query_line_m2 = ", (select max(f.event_id) as mm from events f where " + sql_query_line7 + " (f.insert_date BETWEEN '" & from_date & "' and '" & to_date & "') and (f.event_code<>300) and (f.event_code<>0) and (f.event_code<>249) and (f.event_code<>549) group by f.device_code) em where (em.mm=e.event_id) and "
                Else
                    sql_query_line_m = ", (select max(f.event_id) as mm from events f where (f.insert_date >= '" & from_date & "') and (f.insert_date <= '" & to_date & "') and (f.account_id=" & account_id & ")  group by f.device_code) em where (em.mm=e.event_id) and "
                    sql_query_line_m2 = ", (select max(f.event_id) as mm from events f where " + sql_query_line7 + " (f.insert_date BETWEEN '" & from_date & "' and '" & to_date & "') group by f.device_code) em where (em.mm=e.event_id) and "
                End If
            Else
                sql_query_line_m = " where "
                sql_query_line_m2 = " where "
            End If

            sql_query = ""

            ' The language picks the dictionary table that turns event_code into readable text:
            ' dictionary_events_ua for UA, dictionary_events for RU, dictionary_events_en for EN.
            If gui_lang = "UA" Then
                sql_query = sql_query_line4 & "SELECT e.insert_date, o.name, d.value, e.lon, e.lat, e.speed, e.azimut, e.sat_number, e.gps_validity, e.event_id, e.row_data, e.accuracy, e.device_code FROM `events` e, `dictionary_events_ua` d, `objects` o " & sql_query_line_m & sql_query_line1 & sql_query_line3 & sql_query_line6 & " (e.insert_date >= '" & from_date & "') and (e.insert_date <= '" & to_date & "') and (e.account_id=" & account_id & ")  and (e.event_code = d.event_code) and (e.device_code=o.device_code) and (o.account_id=" & account_id & ")  limit " & COLLECTED_DATA_LIMIT & sql_query_line5
            End If
            If gui_lang = "RU" Then
                sql_query = sql_query_line4 & "SELECT e.insert_date, o.name, d.value, e.lon, e.lat, e.speed, e.azimut, e.sat_number, e.gps_validity, e.event_id, e.row_data, e.accuracy, e.device_code FROM `events` e, `dictionary_events` d, `objects` o " & sql_query_line_m & sql_query_line1 & sql_query_line3 & sql_query_line6 & " (e.insert_date >= '" & from_date & "') and (e.insert_date <= '" & to_date & "') and (e.account_id=" & account_id & ")  and (e.event_code = d.event_code) and (e.device_code=o.device_code) and (o.account_id=" & account_id & ")  limit " & COLLECTED_DATA_LIMIT & sql_query_line5
            End If
            If gui_lang = "EN" Then
                sql_query = sql_query_line4 & "SELECT e.insert_date, o.name, d.value, e.lon, e.lat, e.speed, e.azimut, e.sat_number, e.gps_validity, e.event_id, e.row_data, e.accuracy, e.device_code FROM `events` e, `dictionary_events_en` d, `objects` o " & sql_query_line_m & sql_query_line1 & sql_query_line3 & sql_query_line6 & " (e.insert_date >= '" & from_date & "') and (e.insert_date <= '" & to_date & "') and (e.account_id=" & account_id & ")  and (e.event_code = d.event_code) and (e.device_code=o.device_code) and (o.account_id=" & account_id & ")  limit " & COLLECTED_DATA_LIMIT & sql_query_line5
            End If

            ' Moves the OR device filter and the f-based last-event subquery into the slots the
            ' following query templates read.
            sql_query_line1 = sql_query_line2
            sql_query_line_m = sql_query_line_m2

            If gui_lang = "UA" Then
                ' Events, dictionary and objects are joined in the WHERE clause. BETWEEN includes
                ' both ends of the date range. Rows are sorted newest first before LIMIT, so the
                ' cap keeps the most recent events.
                sql_query = "SELECT e.insert_date, o.name, d.value, e.lon, e.lat, e.speed, e.azimut, e.sat_number, e.gps_validity, e.event_id, e.row_data, e.accuracy, e.device_code FROM `events` e, `dictionary_events_ua` d, `objects` o " & sql_query_line_m & sql_query_line1 & sql_query_line3 & sql_query_line6 & " (e.insert_date BETWEEN '" & from_date & "' and '" & to_date & "') and (e.event_code = d.event_code) and (e.device_code=o.device_code) and (o.account_id=" & account_id & ") order by e.insert_date desc, e.event_id desc limit " & COLLECTED_DATA_LIMIT
            End If
            If gui_lang = "RU" Then
                sql_query = "SELECT e.insert_date, o.name, d.value, e.lon, e.lat, e.speed, e.azimut, e.sat_number, e.gps_validity, e.event_id, e.row_data, e.accuracy, e.device_code FROM `events` e, `dictionary_events` d, `objects` o " & sql_query_line_m & sql_query_line1 & sql_query_line3 & sql_query_line6 & " (e.insert_date BETWEEN '" & from_date & "' and '" & to_date & "') and (e.event_code = d.event_code) and (e.device_code=o.device_code)  and (o.account_id=" & account_id & ") order by e.insert_date desc, e.event_id desc limit " & COLLECTED_DATA_LIMIT
            End If
            If gui_lang = "EN" Then
                sql_query = "SELECT e.insert_date, o.name, d.value, e.lon, e.lat, e.speed, e.azimut, e.sat_number, e.gps_validity, e.event_id, e.row_data, e.accuracy, e.device_code FROM `events` e, `dictionary_events_en` d, `objects` o " & sql_query_line_m & sql_query_line1 & sql_query_line3 & sql_query_line6 & " (e.insert_date BETWEEN '" & from_date & "' and '" & to_date & "') and (e.event_code = d.event_code) and (e.device_code=o.device_code)  and (o.account_id=" & account_id & ") order by e.insert_date desc, e.event_id desc limit " & COLLECTED_DATA_LIMIT
            End If

            ' Shows the SQL that was just built in the text box.
            RichTextBox1.Text = sql_query
            Dim da As MySqlDataAdapter = New MySqlDataAdapter(sql_query, conn)
            da.Fill(table)
            ' The view is sorted the same way as the query, so the newest events stay on top after
            ' binding.
            table.DefaultView.Sort = "insert_date DESC, event_id DESC"

            ' The grid is disabled while its data source is swapped and enabled again afterwards.
            DataGridView_collected_data.Enabled = False
            DataGridView_collected_data.DataSource = table
            DataGridView_collected_data.Enabled = True
            ' Headers are set for columns 0–8, 10 and 11 only. Columns 9 and 12 keep their SQL
            ' names, event_id and device_code.
            If gui_lang = "UA" Then
                DataGridView_collected_data.Columns.Item(0).HeaderText = "Час"
                DataGridView_collected_data.Columns.Item(1).HeaderText = "Об'єкт"
                DataGridView_collected_data.Columns.Item(2).HeaderText = "Подія"
                DataGridView_collected_data.Columns.Item(3).HeaderText = "Довгота, гр"
                DataGridView_collected_data.Columns.Item(4).HeaderText = "Широта, гр"
                DataGridView_collected_data.Columns.Item(5).HeaderText = "Швидкість, км/год"
                DataGridView_collected_data.Columns.Item(6).HeaderText = "Напрямок, гр"
                DataGridView_collected_data.Columns.Item(7).HeaderText = "Кількість супутників"
                DataGridView_collected_data.Columns.Item(8).HeaderText = "Достовірність координат"
                DataGridView_collected_data.Columns.Item(10).HeaderText = "Пакет з даними"
                DataGridView_collected_data.Columns.Item(11).HeaderText = "Точність, м"
            End If
            If gui_lang = "RU" Then
                DataGridView_collected_data.Columns.Item(0).HeaderText = "Время"
                DataGridView_collected_data.Columns.Item(1).HeaderText = "Объект"
                DataGridView_collected_data.Columns.Item(2).HeaderText = "Событие"
                DataGridView_collected_data.Columns.Item(3).HeaderText = "Долгота, гр"
                DataGridView_collected_data.Columns.Item(4).HeaderText = "Широта, гр"
                DataGridView_collected_data.Columns.Item(5).HeaderText = "Скорость, км/ч"
                DataGridView_collected_data.Columns.Item(6).HeaderText = "Направление, гр"
                DataGridView_collected_data.Columns.Item(7).HeaderText = "Количество спутников"
                DataGridView_collected_data.Columns.Item(8).HeaderText = "Достоверность координат"
                DataGridView_collected_data.Columns.Item(10).HeaderText = "Пакет с данными"
                DataGridView_collected_data.Columns.Item(11).HeaderText = "Точность, м"
            End If
            If gui_lang = "EN" Then
                DataGridView_collected_data.Columns.Item(0).HeaderText = "Time"
                DataGridView_collected_data.Columns.Item(1).HeaderText = "Object"
                DataGridView_collected_data.Columns.Item(2).HeaderText = "Event"
                DataGridView_collected_data.Columns.Item(3).HeaderText = "Longitude, degree"
                DataGridView_collected_data.Columns.Item(4).HeaderText = "Latitude, degree"
                DataGridView_collected_data.Columns.Item(5).HeaderText = "Speed, km/h"
                DataGridView_collected_data.Columns.Item(6).HeaderText = "Direction, degree"
                DataGridView_collected_data.Columns.Item(7).HeaderText = "Number of satellites"
                DataGridView_collected_data.Columns.Item(8).HeaderText = "Reliability of coordinate"
                DataGridView_collected_data.Columns.Item(10).HeaderText = "Row data"
                DataGridView_collected_data.Columns.Item(11).HeaderText = "Accuracy, m"
            End If

            ' collected_data_first starts False. Widths and the hidden EVENT_ID_COL are applied on
            ' the first successful load only, so widths a user changes later are kept across
            ' reloads.
            If Not collected_data_first Then
                DataGridView_collected_data.RowHeadersWidth = 70
                DataGridView_collected_data.Columns.Item(0).Width = 120
                DataGridView_collected_data.Columns.Item(1).Width = 150
                DataGridView_collected_data.Columns.Item(2).Width = 310
                DataGridView_collected_data.Columns.Item(EVENT_ID_COL).Visible = False
                collected_data_first = True
            End If

            row_count = DataGridView_collected_data.Rows.Count
            ' The total row count is written into the first row's header cell, but only when the
            ' grid reports more than one row.
            If row_count > 1 Then DataGridView_collected_data.Rows.Item(0).HeaderCell.Value = row_count.ToString

            ' Reaching exactly the limit means the query was cut short. The message asks the user
            ' to narrow the period or pick a single object.
            If row_count = COLLECTED_DATA_LIMIT Then
                If gui_lang = "UA" Then
                    MsgBox("Відображено лише перші " & COLLECTED_DATA_LIMIT & " подій - це програмне обмеження. Необхідно або зменшити період перегляду, або вибрати один об'єкт для перегляду всіх даних (<" & COLLECTED_DATA_LIMIT & ") за вказаний період.")
                End If
                If gui_lang = "RU" Then
                    MsgBox("Отображены только первые " & COLLECTED_DATA_LIMIT & " событий - это програмное ограничение. Необходимо либо уменьшить период просмотра, либо выбрать один объект для просмотра всех данных (<" & COLLECTED_DATA_LIMIT & ") за указанный период.")
                End If
                If gui_lang = "EN" Then
                    MsgBox("Only the first " & COLLECTED_DATA_LIMIT & " events are displayed - this is a software restriction. It is necessary to either reduce the viewing period or select one object to view all data (<" & COLLECTED_DATA_LIMIT & ") for the specified period.")
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' A separate Try runs even when loading failed, so elem_anable can re-enable the controls
        ' unless one of the replace calls before it throws.
        Try
            do_event_replace_color()
            do_event_replace_text()
            elem_anable()
            ' Redraws the map from the event data, with False as the first argument.
            load_map(False, EVENT_DATA)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loads all accounts into an editable grid through the shared adapter da_, then calls
    ''' load_account_detals for the summary grid and the account list. It does nothing for any login
    ''' other than the supervisor.
    ''' </summary>
    Private Sub load_account_data()
        Try
            If db_account_name.Equals(SUPERVISOR) Then
                elem_disable()

                ' Resets the save button's colour when the table is reloaded.
                Button_account_save.BackColor = button_color
                ' account_refresh stays True while the grid is rebound and is set back to False at
                ' the end.
                account_refresh = True

                Try
                    Dim table As New DataTable
                    Dim sql_query As String

                    ' Column order matters: the header, width and read-only settings below refer
                    ' to these fields by position. The alias TOB_IXRONEX is left as the header of
                    ' column 12.
                    sql_query = "SELECT account, email, is_blocked, surname, organization, phone, price_per_device, price_per_sms, credit, cashless, account_password_md5, account_id, ixronex as TOB_IXRONEX, price_per_online FROM accounts order by account limit 5000"

                    ' da_ is a shared field, and the command builder attached to it generates
                    ' update commands from this SELECT, so later saves of grid edits go through
                    ' this adapter.
                    da_ = New MySqlDataAdapter(sql_query, conn)
                    Dim sqlb As MySqlCommandBuilder = New MySqlCommandBuilder(da_)

                    Button_account_save.Enabled = True
                    DataGridView_accounts.ReadOnly = False
                    ' Users may edit cells, but they cannot add or delete account rows from this
                    ' grid.
                    DataGridView_accounts.AllowUserToDeleteRows = False
                    DataGridView_accounts.AllowUserToAddRows = False

                    da_.Fill(table)

                    DataGridView_accounts.Enabled = False
                    DataGridView_accounts.DataSource = table
                    DataGridView_accounts.Enabled = True

                    If gui_lang = "UA" Then
                        DataGridView_accounts.Columns.Item(0).HeaderText = "Обліковий запис"
                        DataGridView_accounts.Columns.Item(1).HeaderText = "e-mail"
                        DataGridView_accounts.Columns.Item(2).HeaderText = "Блокування облікового запису"
                        DataGridView_accounts.Columns.Item(3).HeaderText = "П.І.Б."
                        DataGridView_accounts.Columns.Item(4).HeaderText = "Організація"
                        DataGridView_accounts.Columns.Item(5).HeaderText = "Телефон"
                        DataGridView_accounts.Columns.Item(6).HeaderText = "Вартість грн/день за один прилад ""Monitor-MIDALIO"""
                        DataGridView_accounts.Columns.Item(7).HeaderText = "Вартість грн/sms"
                        DataGridView_accounts.Columns.Item(8).HeaderText = "Кредит, грн"
                        DataGridView_accounts.Columns.Item(9).HeaderText = "Безготівковий"
                        DataGridView_accounts.Columns.Item(10).HeaderText = "Хеш паролю облікового запису"
                        DataGridView_accounts.Columns.Item(13).HeaderText = "Вартість грн/день за один прилад режиму ""online"""
                    End If
                    If gui_lang = "RU" Then
                        DataGridView_accounts.Columns.Item(0).HeaderText = "Учетная запись"
                        DataGridView_accounts.Columns.Item(1).HeaderText = "e-mail"
                        DataGridView_accounts.Columns.Item(2).HeaderText = "Блокировка учетной записи"
                        DataGridView_accounts.Columns.Item(3).HeaderText = "Ф.И.О."
                        DataGridView_accounts.Columns.Item(4).HeaderText = "Организация"
                        DataGridView_accounts.Columns.Item(5).HeaderText = "Телефон"
                        DataGridView_accounts.Columns.Item(6).HeaderText = "Стоимость грн/день за один прибор ""Monitor-MIDALIO"""
                        DataGridView_accounts.Columns.Item(7).HeaderText = "Стоимость грн/sms"
                        DataGridView_accounts.Columns.Item(8).HeaderText = "Кредит, грн"
                        DataGridView_accounts.Columns.Item(9).HeaderText = "Безналичный"
                        DataGridView_accounts.Columns.Item(10).HeaderText = "Хеш пароля учетной записи"
                        DataGridView_accounts.Columns.Item(13).HeaderText = "Стоимость грн/день за один прибор в режиме ""online"""
                    End If
                    If gui_lang = "EN" Then
                        DataGridView_accounts.Columns.Item(0).HeaderText = "Account"
                        DataGridView_accounts.Columns.Item(1).HeaderText = "e-mail"
                        DataGridView_accounts.Columns.Item(2).HeaderText = "Account lockout"
                        DataGridView_accounts.Columns.Item(3).HeaderText = "Full Name"
                        DataGridView_accounts.Columns.Item(4).HeaderText = "Organization"
                        DataGridView_accounts.Columns.Item(5).HeaderText = "Phone"
                        DataGridView_accounts.Columns.Item(6).HeaderText = "Price UAH/day per device ""Monitor-MIDALIO"""
                        DataGridView_accounts.Columns.Item(7).HeaderText = "Price UAH/sms"
                        DataGridView_accounts.Columns.Item(8).HeaderText = "Credit, UAH"
                        DataGridView_accounts.Columns.Item(9).HeaderText = "Cashless"
                        DataGridView_accounts.Columns.Item(10).HeaderText = "Hash account password"
                        DataGridView_accounts.Columns.Item(13).HeaderText = "Price UAH/day per device ""online"""
                    End If
                    DataGridView_accounts.Columns.Item(0).Width = 100
                    DataGridView_accounts.Columns.Item(1).Width = 100
                    DataGridView_accounts.Columns.Item(2).Width = 100
                    DataGridView_accounts.Columns.Item(3).Width = 100
                    ' Column 10 (password hash), column 11 (account_id) and column 0 (account
                    ' name) cannot be edited; every other selected field can.
                    DataGridView_accounts.Columns.Item(10).ReadOnly = True
                    DataGridView_accounts.Columns.Item(11).ReadOnly = True
                    DataGridView_accounts.Columns.Item(0).ReadOnly = True

                    ' Runs after the accounts grid is bound, inside the same handler, so an error
                    ' in the main load skips the summary.
                    load_account_detals()

                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

                ' Reached whether or not the inner Try failed, so controls are re-enabled after an
                ' error as well.
                elem_anable()
                account_refresh = False
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills a read-only summary grid with each account's count of in-service devices, its
    ''' online_devices value and its latest balance. It then rebuilds the account combo box with a
    ''' prompt item at index 0.
    ''' </summary>
    Private Sub load_account_detals()
        Try
            Dim table As New DataTable
            Dim sql_query As String
            Dim cmd As MySqlCommand
            Dim reader As MySqlDataReader

            ' Left joins keep every account in the result. Accounts with no in-service objects get
            ' a null device_number, and accounts with no balance history get a null balance_after.
            ' The latest balance is the history row with the highest id per account.
            sql_query = "select aa.account, aa.device_number, aa.online_devices, bb.balance_after from (select a.account_id, a.account, a.online_devices, b.device_number from (select account_id, account, online_devices from accounts) a left join (SELECT account_id, count(*) as device_number FROM objects WHERE out_of_sevice=0 group by account_id) b ON a.account_id=b.account_id) aa left join (select a.id, a.account_id, a.balance_after from history_changes_balance a, (select max(id) as m_id from history_changes_balance group by account_id) mm where mm.m_id=a.id) bb ON aa.account_id=bb.account_id order by aa.account limit 10000"

            Dim da As MySqlDataAdapter = New MySqlDataAdapter(sql_query, conn)
            da.Fill(table)

            ' The grid is disabled while its data source is swapped and enabled again afterwards.
            DataGridView_device_account.Enabled = False
            DataGridView_device_account.DataSource = table
            DataGridView_device_account.Enabled = True

            If gui_lang = "UA" Then
                DataGridView_device_account.Columns.Item(0).HeaderText = "Обліковий запис"
                DataGridView_device_account.Columns.Item(1).HeaderText = "Кількість приладів ""Monitor-MIDALIO"""
                DataGridView_device_account.Columns.Item(2).HeaderText = "Кількість приладів ""online"""
                DataGridView_device_account.Columns.Item(3).HeaderText = "Поточний баланс"
            End If
            If gui_lang = "RU" Then
                DataGridView_device_account.Columns.Item(0).HeaderText = "Учетная запись"
                DataGridView_device_account.Columns.Item(1).HeaderText = "Количество приборов ""Monitor-MIDALIO"""
                DataGridView_device_account.Columns.Item(2).HeaderText = "Количество приборов ""online"""
                DataGridView_device_account.Columns.Item(3).HeaderText = "Текущий баланс"
            End If
            If gui_lang = "EN" Then
                DataGridView_device_account.Columns.Item(0).HeaderText = "Account"
                DataGridView_device_account.Columns.Item(1).HeaderText = "Number of devices ""Monitor-MIDALIO"""
                DataGridView_device_account.Columns.Item(2).HeaderText = "Number of devices ""online"""
                DataGridView_device_account.Columns.Item(3).HeaderText = "Current balance"
            End If
            DataGridView_device_account.Columns.Item(0).Width = 100
            DataGridView_device_account.Columns.Item(1).Width = 80
            DataGridView_device_account.Columns.Item(2).Width = 80
            DataGridView_device_account.Columns.Item(3).Width = 90

            ' A separate command reads the account names, so the combo box is filled row by row
            ' from a data reader.
            cmd = New MySqlCommand
            cmd.Connection = conn
            ' The prompt item sits at index 0 ahead of the names, matching how the device-code
            ' list elsewhere keeps its real entries from index 1.
            ComboBox_accounts.Items.Clear()
            If gui_lang = "UA" Then ComboBox_accounts.Items.Add("Вкажіть обліковий запис")
            If gui_lang = "RU" Then ComboBox_accounts.Items.Add("Укажите учетную запись")
            If gui_lang = "EN" Then ComboBox_accounts.Items.Add("Specify account")
            ' The names are sorted and capped at the same 5000 rows as the accounts grid.
            cmd.CommandText = "SELECT account FROM accounts order by account limit 5000"

            reader = cmd.ExecuteReader

            While reader.Read
                ComboBox_accounts.Items.Add(reader.GetValue(0))
            End While
            ' The reader has to be closed before this connection can run another command, because
            ' a MySQL connection allows only one open reader at a time.
            reader.Close()
            ' Selects the prompt item, so no account is chosen after a reload.
            ComboBox_accounts.SelectedIndex = 0

        Catch ex As Exception
        End Try
    End Sub

End Class
