' Loads per-account lookup data into the main form's controls and drives the embedded map. The
' report sensor loader queries MySQL for the sensors found in a device's latest event between
' from_date and to_date, and fills two combo boxes that stay aligned by index. The three grid
' loaders fill the notification, autoreplace and color grids through the shared adapter da_. Each
' grid loader brackets its work with elem_disable/elem_anable and a *_refresh flag. The map
' helpers convert string coordinates to numbers, serialize them as JSON arguments and run a
' JavaScript call in WebView21, but only while ComboBox_map_type has its first entry selected, and
' they swallow every error.
Imports System.Data
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Security.Cryptography.X509Certificates
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq


Partial Public Class Form_main
    Inherits System.Windows.Forms.Form

    '-----------------google map-----------------------------------------------
    '-----------------google map-----------------------------------------------



    Private Sub load_report_sensor_list()
        ' Fills ComboBox_report_sensor with sensor names and ComboBox_report_sensor_id with the
        ' matching ids, so the same index in both lists refers to one sensor. Index 0 of each list
        ' is a prompt, not a sensor.
        Dim sensor_query As String
        Dim device_code As String

        sensor_query = ""
        device_code = ""

        ' A new command is made on every call, so the parameters added below never pile up across
        ' calls.
        Dim command As New MySqlCommand

        Try

            ' Both lists are cleared before the refill so their indexes start aligned again.
            ComboBox_report_sensor.Items.Clear()

            If gui_lang = "UA" Then
                ComboBox_report_sensor.Items.Add("Виберіть сенсор")
            End If

            If gui_lang = "RU" Then
                ComboBox_report_sensor.Items.Add("Выберите датчик")
            End If

            If gui_lang = "EN" Then
                ComboBox_report_sensor.Items.Add("Select the sensor")
            End If

            ComboBox_report_sensor_id.Items.Clear()
            ' This prompt is added whatever gui_lang is. For a value other than UA, RU or EN the
            ' name list gets no prompt and sensor_query stays empty, so ExecuteReader throws into
            ' the catch, which shows the error, and nothing is selected.
            ComboBox_report_sensor_id.Items.Add("Выберите sensor")
            command.Connection = conn
            Dim name_object As String = ComboBox_report_object_list.Text.ToString()

            ' The device code is read from the combo box text, so a typed value that is not in the
            ' list is passed to the query unchanged.
            Dim id_object As String = ComboBox_report_object_device_code_list.Text.ToString()

            sensor_query = ""
            ' !!!предыдущий вариант, с проверкой по уникальному списку`

            If gui_lang = "UA" Then
                sensor_query = "select s.sensor, r.sensorid " + _
                   "from sensors_ua s," + _
                   "(select DISTINCT(d.sensor_id) as sensorid " + _
                   "FROM events_details d, " + _
                   "(select max(res.event_id) max_id from " + _
                   "(select  event_id, device_code from events where (account_id=" & account_id & ") and (insert_date >= @from_date) and (insert_date <= @to_date)) res " + _
                   "where res.device_code=@device_code) e " + _
                   "where (e.max_id=d.event_id) ) r " + _
                   "where (s.sensor_id=r.sensorid) and (s.sensor_id<>84) and (s.sensor_id<>85) limit 500"
            End If
            If gui_lang = "RU" Then
                sensor_query = "select s.sensor, r.sensorid " +
                                "from sensors s," +
                                "(select DISTINCT(d.sensor_id) as sensorid " +
                                "FROM events_details d, " +
                                "(select max(res.event_id) max_id from " +
                                "(select  event_id, device_code from events where (account_id=" & account_id & ") and (insert_date >= @from_date) and (insert_date <= @to_date)) res " +
                                "where res.device_code=@device_code) e " +
                                "where (e.max_id=d.event_id) ) r " +
                                "where (s.sensor_id=r.sensorid) and (s.sensor_id<>84) and (s.sensor_id<>85) limit 500"
            End If

            If gui_lang = "EN" Then
                sensor_query = "select s.sensor, r.sensorid " +
                                "from sensors_en s," +
                                "(select DISTINCT(d.sensor_id) as sensorid " +
                                "FROM events_details d, " +
                                "(select max(res.event_id) max_id from " +
                                "(select  event_id, device_code from events where (account_id=" & account_id & ") and (insert_date >= @from_date) and (insert_date <= @to_date)) res " +
                                "where res.device_code=@device_code) e " +
                                "where (e.max_id=d.event_id) ) r " +
                                "where (s.sensor_id=r.sensorid) and (s.sensor_id<>84) and (s.sensor_id<>85) limit 500"
            End If

            '----------------- универсальный вариант для 1 объекта------------
            If gui_lang = "UA" Then
                ' Finds the highest event_id the device logged between the two dates, inclusive at
                ' both ends. It takes each distinct sensor_id in that event's details and joins it
                ' to the language's sensor table for the name, skipping sensors 84 and 85 and
                ' returning at most 500 rows. Example: if the latest event in range has details
                ' for sensors 3, 84 and 12, the lists get the prompt plus entries for 3 and 12. If
                ' the device has no event in range, max() is NULL, no detail row matches, and only
                ' the prompts remain.
                sensor_query = "select s.sensor, r.sensorid " +
                                "from sensors_ua s," +
                                "(select DISTINCT(d.sensor_id) as sensorid " +
                                "FROM events_details d, " +
                                "(select  max(event_id) max_id from events " +
                                "where (device_code=@device_code) and (insert_date BETWEEN @from_date and @to_date) ) e " +
                                "where (e.max_id=d.event_id) ) r " +
                                "where (s.sensor_id=r.sensorid) and (s.sensor_id<>84) and (s.sensor_id<>85) limit 500"
            End If

            ' Only the sensor name table changes with the language: sensors for RU, sensors_ua for
            ' UA and sensors_en for EN.
            If gui_lang = "RU" Then
                sensor_query = "select s.sensor, r.sensorid " +
                                "from sensors s," +
                                "(select DISTINCT(d.sensor_id) as sensorid " +
                                "FROM events_details d, " +
                                "(select  max(event_id) max_id from events " +
                                "where (device_code=@device_code) and (insert_date BETWEEN @from_date and @to_date) ) e " +
                                "where (e.max_id=d.event_id) ) r " +
                                "where (s.sensor_id=r.sensorid) and (s.sensor_id<>84) and (s.sensor_id<>85) limit 500"
            End If

            If gui_lang = "EN" Then
                sensor_query = "select s.sensor, r.sensorid " +
                                "from sensors_en s," +
                                "(select DISTINCT(d.sensor_id) as sensorid " +
                                "FROM events_details d, " +
                                "(select  max(event_id) max_id from events " +
                                "where (device_code=@device_code) and (insert_date BETWEEN @from_date and @to_date) ) e " +
                                "where (e.max_id=d.event_id) ) r " +
                                "where (s.sensor_id=r.sensorid) and (s.sensor_id<>84) and (s.sensor_id<>85) limit 500"
            End If

            RichTextBox1.Text = sensor_query
            command.CommandText = sensor_query
            ' MySQL parameters are matched by name, so the order they are added in does not
            ' matter; from_date and to_date are form-level values.
            command.Parameters.AddWithValue("@device_code", id_object)
            command.Parameters.AddWithValue("@from_date", from_date)
            command.Parameters.AddWithValue("@to_date", to_date)

            Dim MyReader2 As MySqlDataReader = command.ExecuteReader()
            ' Each row adds to both lists in the same step, which keeps each name at the same
            ' index as its id.
            While MyReader2.Read()
                ComboBox_report_sensor.Items.Add(MyReader2.GetValue(0).ToString)
                ComboBox_report_sensor_id.Items.Add(MyReader2.GetValue(1).ToString)
            End While
            ' The reader has to be closed before conn can run another command, since a MySQL
            ' connection allows only one open reader at a time.
            MyReader2.Close()


            ' Both lists start on the prompt row, so no sensor counts as chosen until the user
            ' picks one.
            ComboBox_report_sensor.SelectedIndex = 0
            ComboBox_report_sensor_id.SelectedIndex = 0


        Catch ex As Exception
            ' On failure the error is shown, and the lists keep whatever rows were added before
            ' it.
            MsgBox(ex.Message)
        End Try


    End Sub


    ''' <summary>
    ''' Loads up to 10000 notification rules of the current account, newest id first, into
    ''' DataGridView_notification through da_. The grid and da_ stay paired until another loader
    ''' replaces da_.
    ''' </summary>
    Private Sub load_notification_data()


        Try

            ' Controls are disabled for the load and re-enabled in the second Try, which still
            ' runs when this block fails because its catch does not rethrow.
            elem_disable()

            Button_notification_save.BackColor = button_color
            ' notification_refresh marks the load as in progress and is cleared only after
            ' elem_anable at the end.
            notification_refresh = True
            Dim result As New DataTable

            ' The column order of this select fixes the grid indexes used below: 0 name, 1 sensor,
            ' 2 target_value, 3 id, 4 account_id, 5 above_value, 6 below_value, 7 send_email, 8
            ' email, 9 send_sms, 10 phone, 11 device_code, 12 sensor_id, 13 lang. Reordering the
            ' select shifts every Columns(n) line.
            Dim sqlstring As String = "SELECT name, sensor, target_value, id, account_id, above_value, below_value, send_email, email, send_sms, phone, device_code, sensor_id, lang from notification where (account_id=" & account_id & ") order by id desc limit 10000"
            ' da_ is a single form-level adapter shared with load_text_data and load_color_data,
            ' so it always belongs to whichever grid was loaded last.
            da_ = New MySqlDataAdapter(sqlstring, conn)

            ' Creating the command builder registers it with da_, and it derives insert, update
            ' and delete commands from the select using the id key in the result. Without the
            ' notification right, da_ gets no write commands, and only reading works.
            If user_profile.notification Then
                Dim cb As New MySqlCommandBuilder(da_)
            End If


            da_.Fill(result)

            ' The grid is disabled while its DataSource is swapped and its columns are generated,
            ' then enabled again.
            DataGridView_notification.Enabled = False
            DataGridView_notification.DataSource = result

            DataGridView_notification.Enabled = True

            ' Columns 0, 1, 13, 3, 4, 11 and 12 are locked, which leaves 2 and 5 to 10 editable in
            ' the grid.
            DataGridView_notification.Columns(0).ReadOnly = True
            DataGridView_notification.Columns(1).ReadOnly = True

            DataGridView_notification.Columns(13).ReadOnly = True

            ' Only the visible columns get headers. For a gui_lang other than UA, RU or EN, every
            ' header keeps its database column name.
            If gui_lang = "UA" Then
                DataGridView_notification.Columns(0).HeaderText = "Об'экт"
                DataGridView_notification.Columns(1).HeaderText = "Джерело сповіщення"
                DataGridView_notification.Columns(2).HeaderText = "Значення джерела/ фільтру"
                DataGridView_notification.Columns(5).HeaderText = "Сповіщення при перевищенні/ відновленні"
                DataGridView_notification.Columns(6).HeaderText = "Сповіщення при пониженні/ відсутності"
                DataGridView_notification.Columns(7).HeaderText = "Відправити e-mail"
                DataGridView_notification.Columns(8).HeaderText = "Перелік e-mail через кому"
                DataGridView_notification.Columns(9).HeaderText = "Відправити SMS"
                DataGridView_notification.Columns(10).HeaderText = "Номери телефонів через кому"
                DataGridView_notification.Columns(13).HeaderText = "Мова сповіщення"
                '----------------------------------------------------
            End If
            If gui_lang = "RU" Then
                DataGridView_notification.Columns(0).HeaderText = "Объект"
                DataGridView_notification.Columns(1).HeaderText = "Источник оповещения"
                DataGridView_notification.Columns(2).HeaderText = "Значение источника/ фильтра"
                DataGridView_notification.Columns(5).HeaderText = "Оповещение при превышении/ возобновлении"
                DataGridView_notification.Columns(6).HeaderText = "Оповещение при понижении/ отсутствии"
                DataGridView_notification.Columns(7).HeaderText = "Отправить e-mail"
                DataGridView_notification.Columns(8).HeaderText = "Список e-mail через запятую"
                DataGridView_notification.Columns(9).HeaderText = "Отправить SMS"
                DataGridView_notification.Columns(10).HeaderText = "Номера телефонов через запятую"
                DataGridView_notification.Columns(13).HeaderText = "Язык оповещения"
                '----------------------------------------------------
            End If
            If gui_lang = "EN" Then
                DataGridView_notification.Columns(0).HeaderText = "Object"
                DataGridView_notification.Columns(1).HeaderText = "Warning source"
                DataGridView_notification.Columns(2).HeaderText = "Value of source/ filtr"
                DataGridView_notification.Columns(5).HeaderText = "Notification when exceeding/ resuming"
                DataGridView_notification.Columns(6).HeaderText = "Notification when lowered/ absence"
                DataGridView_notification.Columns(7).HeaderText = "Send e-mail"
                DataGridView_notification.Columns(8).HeaderText = "List of e-mail comma separation"
                DataGridView_notification.Columns(9).HeaderText = "Send SMS"
                DataGridView_notification.Columns(10).HeaderText = "Phone list with comma separation"
                DataGridView_notification.Columns(13).HeaderText = "Notification language"
                '----------------------------------------------------
            End If

            ' id and account_id are hidden but stay in the bound table, so each row keeps its key
            ' for the adapter's generated commands.
            DataGridView_notification.Columns(3).ReadOnly = True
            DataGridView_notification.Columns(4).ReadOnly = True
            DataGridView_notification.Columns(3).Visible = False
            DataGridView_notification.Columns(4).Visible = False

            ' The SMS flag and phone list are hidden from the grid but still loaded and not
            ' locked.
            DataGridView_notification.Columns(9).Visible = False
            DataGridView_notification.Columns(10).Visible = False

            DataGridView_notification.Columns(11).ReadOnly = True
            DataGridView_notification.Columns(12).ReadOnly = True
            DataGridView_notification.Columns(11).Visible = False
            DataGridView_notification.Columns(12).Visible = False

            '-----------------------------------

        Catch ex As Exception
            ' Unlike the text and color loaders, a failure here is reported to the user.
            MsgBox(ex.Message)
        End Try

        ' Runs after the load whether it succeeded or not, so a failed query does not leave the
        ' controls disabled or the flag set.
        Try

            elem_anable()
            notification_refresh = False
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same pattern for event_text_replace, up to 5000 rows: column 0 is the object text, 1 the
    ''' event text and 2 the replacement, with indexes following the select order. Any error here is
    ''' swallowed without a message, and a failed Fill leaves the grid showing its previous data.
    ''' </summary>
    Private Sub load_text_data()


        Try

            elem_disable()

            Button_autoreplace_save.BackColor = button_color
            autoreplace_refresh = True
            Dim result As New DataTable

            Dim sqlstring As String = "SELECT name, text, autoreplace, id, account_id from event_text_replace where (account_id=" & account_id & ") order by id desc limit 5000"
            da_ = New MySqlDataAdapter(sqlstring, conn)

            ' для редактирования текстовых ресурсов только админ
            If user_profile.admin Then
                Dim cb As New MySqlCommandBuilder(da_)
            End If


            da_.Fill(result)

            DataGridView_autoreplace.Enabled = False
            DataGridView_autoreplace.DataSource = result

            DataGridView_autoreplace.Enabled = True

            ' id and account_id are locked here and hidden below; the three text columns stay
            ' editable.
            DataGridView_autoreplace.Columns(3).ReadOnly = True
            DataGridView_autoreplace.Columns(4).ReadOnly = True

            If gui_lang = "UA" Then
                DataGridView_autoreplace.Columns(0).HeaderText = "Текст в об'єкті (% - усі об'єкти)"
                DataGridView_autoreplace.Columns(1).HeaderText = "Текст в події (% - усі події)"
                DataGridView_autoreplace.Columns(2).HeaderText = "Текст автозаміни опису події"
                '----------------------------------------------------
            End If
            If gui_lang = "RU" Then
                DataGridView_autoreplace.Columns(0).HeaderText = "Текст в объекте (% - все объекты)"
                DataGridView_autoreplace.Columns(1).HeaderText = "Текст в событии (% - все события)"
                DataGridView_autoreplace.Columns(2).HeaderText = "Текст автозамены описания события"
                '----------------------------------------------------
            End If
            If gui_lang = "EN" Then
                DataGridView_autoreplace.Columns(0).HeaderText = "Text in the object (% - all objects)"
                DataGridView_autoreplace.Columns(1).HeaderText = "Text in the event (% - all events)"
                DataGridView_autoreplace.Columns(2).HeaderText = "Autoreplacement's text of event's description"
                '----------------------------------------------------
            End If

            DataGridView_autoreplace.Columns(3).Visible = False
            DataGridView_autoreplace.Columns(4).Visible = False

            '-----------------------------------

        Catch ex As Exception

        End Try

        Try

            elem_anable()
            autoreplace_refresh = False
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same pattern for event_text_color, where column 2 holds the color for each pair of object
    ''' text and event text. Errors are also swallowed silently.
    ''' </summary>
    Private Sub load_color_data()


        Try

            elem_disable()

            Button_color_save.BackColor = button_color
            color_refresh = True
            Dim result As New DataTable

            Dim sqlstring As String = "SELECT name, text, color, id, account_id from event_text_color where (account_id=" & account_id & ") order by id desc limit 5000"
            da_ = New MySqlDataAdapter(sqlstring, conn)

            ' для редактирования текстовых ресурсов только админ
            If user_profile.admin Then
                Dim cb As New MySqlCommandBuilder(da_)
            End If


            da_.Fill(result)

            DataGridView_text_color.Enabled = False
            DataGridView_text_color.DataSource = result

            DataGridView_text_color.Enabled = True

            DataGridView_text_color.Columns(3).ReadOnly = True
            DataGridView_text_color.Columns(4).ReadOnly = True

            If gui_lang = "UA" Then
                DataGridView_text_color.Columns(0).HeaderText = "Текст в об'єкті (% - усі об'єкти)"
                DataGridView_text_color.Columns(1).HeaderText = "Текст в події (% - усі події)"
                DataGridView_text_color.Columns(2).HeaderText = "Колір"
                '----------------------------------------------------
            End If
            If gui_lang = "RU" Then
                DataGridView_text_color.Columns(0).HeaderText = "Текст в объекте (% - все объекты)"
                DataGridView_text_color.Columns(1).HeaderText = "Текст в событии (% - все события)"
                DataGridView_text_color.Columns(2).HeaderText = "Цвет"
                '----------------------------------------------------
            End If
            If gui_lang = "EN" Then
                DataGridView_text_color.Columns(0).HeaderText = "Text in the object (% - all objects)"
                DataGridView_text_color.Columns(1).HeaderText = "Text in the event (% - all events)"
                DataGridView_text_color.Columns(2).HeaderText = "Color"
                '----------------------------------------------------
            End If

            DataGridView_text_color.Columns(3).Visible = False
            DataGridView_text_color.Columns(4).Visible = False

            '-----------------------------------

        Catch ex As Exception

        End Try

        Try

            ' do_text_color runs after the load attempt, even a failed one, and before
            ' elem_anable, so it works on whatever the grid now holds while color_refresh is still
            ' True.
            do_text_color()
            elem_anable()
            color_refresh = False
        Catch ex As Exception

        End Try

    End Sub


#Region "google map"

    ''' <summary>
    ''' Puts a marker with name and info text at lat/lon through the page's addMarker function,
    ''' optionally clearing the map first and centering on the point afterwards. Any map type other
    ''' than index 0 makes it do nothing.
    ''' </summary>
    Private Sub Google_Balun(ByVal lat As String, ByVal lon As String, ByVal name As String, ByVal info As String, ByVal clear As Boolean, ByVal center As Boolean)

        Try
            If ComboBox_map_type.SelectedIndex = 0 Then


                ' The loop below sends slots 0 to 3 only.
                Dim arguments(4) As Object
                ' CDbl parses with the current culture, so a coordinate string whose decimal
                ' separator does not match that culture can throw or give a different number. A
                ' throw lands in the silent catch, and no marker is added.
                arguments(0) = CDbl(lat)
                arguments(1) = CDbl(lon)
                ' Passing the strings through JsonConvert escapes quotes, backslashes and line
                ' breaks in name or info, so each one becomes a valid JavaScript string literal.
                arguments(2) = New [String](name)
                arguments(3) = New [String](info)


                ' The clear call is issued before the marker script, so the new marker is meant to
                ' be the only one on the map.
                If clear = True Then Map_Clear()

                ' script is a form-level field shared with the other map helpers and is rebuilt
                ' from scratch here. Example, with a dot-decimal culture: lat "50.45", lon
                ' "30.52", name "Car", info "ok" give addMarker(50.45, 30.52, "Car", "ok");
                script = "addMarker("
                For i As Integer = 0 To 3
                    If i <> 0 Then
                        script = script & ", "
                    End If
                    script = script & JsonConvert.SerializeObject(arguments(i))

                Next
                script = script + ");"

                ' ExecuteScriptAsync is not awaited, so the page's result and any script error are
                ' not observed here.
                WebView21.ExecuteScriptAsync(script)

                If center = True Then Map_Center(lat, lon)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Asks the page to remove its drawn items through clearMap, using the same map type guard and
    ''' silent catch.
    ''' </summary>
    Private Sub Map_Clear()

        Try
            If ComboBox_map_type.SelectedIndex = 0 Then

                Dim script_fun As String = "clearMap();"

                WebView21.ExecuteScriptAsync(script_fun)


            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Recenters the map through SetCenter. Example: "50.45" and "30.52" produce SetCenter(50.45,
    ''' 30.52); an unparsable coordinate throws into the catch, and the map does not move.
    ''' </summary>
    Private Sub Map_Center(ByVal lat As String, ByVal lon As String)

        Try
            If ComboBox_map_type.SelectedIndex = 0 Then


                Dim arguments(2) As Object
                arguments(0) = CDbl(lat)
                arguments(1) = CDbl(lon)


                script = "SetCenter("
                For i As Integer = 0 To 1
                    If i <> 0 Then
                        script = script & ", "
                    End If
                    script = script & JsonConvert.SerializeObject(arguments(i))

                Next
                script = script + ");"

                WebView21.ExecuteScriptAsync(script)


            End If

        Catch ex As Exception

        End Try


    End Sub


    ''' <summary>
    ''' Appends one point through addLatLngPoly, so calling it once per position, in order, builds
    ''' the path point by point.
    ''' </summary>
    Private Sub add_Poly(ByVal lat As String, ByVal lon As String)

        Try
            If ComboBox_map_type.SelectedIndex = 0 Then


                Dim arguments(2) As Object
                arguments(0) = CDbl(lat)
                arguments(1) = CDbl(lon)


                script = "addLatLngPoly("
                For i As Integer = 0 To 1
                    If i <> 0 Then
                        script = script & ", "
                    End If
                    script = script & JsonConvert.SerializeObject(arguments(i))

                Next
                script = script + ");"

                WebView21.ExecuteScriptAsync(script)


            End If

        Catch ex As Exception

        End Try


    End Sub


    ''' <summary>
    ''' Draws a circle through addCircle(lat, lon, radius) under the same map type guard.
    ''' </summary>
    Private Sub Google_Circle(ByVal lat As String, ByVal lon As String, ByVal radius As String)

        Try
            If ComboBox_map_type.SelectedIndex = 0 Then


                Dim arguments(3) As Object
                arguments(0) = CDbl(lat)
                arguments(1) = CDbl(lon)
                ' CInt rounds a fractional radius, so "150.6" is sent as 151. A non-numeric radius
                ' throws into the silent catch, and nothing is drawn.
                arguments(2) = CInt(radius)

                script = "addCircle("
                For i As Integer = 0 To 2
                    If i <> 0 Then
                        script = script & ", "
                    End If
                    script = script & JsonConvert.SerializeObject(arguments(i))

                Next
                script = script + ");"

                WebView21.ExecuteScriptAsync(script)


            End If

        Catch ex As Exception

        End Try


    End Sub


#End Region


End Class
