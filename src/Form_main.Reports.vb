' Builds one of three reports in DataGridView_report from device event rows in a MySQL database;
' the index of ComboBox_report_type picks which one. Index 2 gives the minimum, average and
' maximum of one sensor for one object. Index 1 splits each object's track into alternating motion
' and parking segments. Index 0 sums each object's distance in four speed bands. Every branch
' sends the date pickers' text as from_date and to_date in parameterized queries on the shared
' connection conn, shows each query's text in RichTextBox1, and picks labels by comparing gui_lang
' with "UA", "RU" and "EN".
Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography
Imports System.Math
Imports Microsoft.Web.WebView2.WinForms
Imports System.Data.OleDb

Partial Public Class Form_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the report button by running the branch for the selected report type. Controls are
    ''' restored in a separate Try at the end, so a failed report still leaves the form usable. Each
    ''' branch that gets past its input checks clears the grid's rows and columns first, so a click
    ''' replaces the previous report.
    ''' </summary>
    Private Sub Button_do_report_Click(sender As Object, e As EventArgs) Handles Button_do_report.Click

        ' Holds one device's events for the current object. It is recreated for each object, so
        ' rows from the previous object never mix in.
        Dim dtx As DataTable
        ' Starts as Nothing so the Catch block can tell whether a reader was ever opened before it
        ' closes one.
        Dim drd As MySqlDataReader = Nothing
        ' One command is reused for both queries of the sensor report; after its setup only the
        ' row sensor parameter changes.
        Dim cmd7 As New MySqlCommand
        Dim sSQL As String
        ' objekt is the name written to the grid, while objekt_dev_code is the value used in the
        ' SQL device filter.
        Dim objekt As String = ""
        Dim objekt_dev_code As String = ""
        Dim i As Integer = 0
        ' Number of objects to process: the item count minus the index-0 entry, or 1 when a single
        ' object is selected.
        Dim count_obj_id As Integer = 0
        ' In the sensor and segment reports, j counts the rows written so far, and each new row is
        ' addressed as j - 1.
        Dim j As Integer = 0

        ' Set when a single object is picked, so the loop does not overwrite objekt and
        ' objekt_dev_code from the list items.
        Dim not_all_obj As Boolean = False
        ' In the segment and speed-band loops this is False only until the first sorted row is
        ' seen, which seeds the start time (and in the segment report the position and type).
        Dim first_time_stoyanka As Boolean = False
        ' In the segment report, True while the open segment is motion and False while it is
        ' parking; the state machine branches on it.
        Dim first_time_move As Boolean = False
        ' Pending switches. stoyanka_na_chekanii is set in a parking segment when speed first
        ' rises above SPEED_MIN, and dvizhenie_na_chekanii is set in a motion segment when speed
        ' first drops below it. Each stays set until the change has lasted long enough to close
        ' the segment, or until the speed goes back, which clears it.
        Dim stoyanka_na_chekanii As Boolean = False
        Dim dvizhenie_na_chekanii As Boolean = False

        ' Time of the row where the pending switch was first seen. A closed segment ends here, not
        ' at the later row that confirmed the switch.
        Dim next_time As String = ""
        ' Timestamps are kept as strings from DataRow ToString and parsed back with CDate, so both
        ' steps use the current culture's date format.
        Dim before_record_time As String = ""
        Dim record_time As String = ""
        ' parking_coord_* is the current position and is frozen while a switch is pending.
        ' next_parking_coord_* is the row just read. before_parking_coord_* is the last point used
        ' for distance, and is empty when no point has been counted since the last segment closed.
        Dim parking_coord_lon As String = ""
        Dim parking_coord_lat As String = ""
        Dim next_parking_coord_lon As String = ""
        Dim next_parking_coord_lat As String = ""
        Dim before_parking_coord_lon As String = ""
        Dim before_parking_coord_lat As String = ""

        Dim speed_text As String

        ' calculateDistance results are summed as-is and divided by 1000 for the km columns, so
        ' the sums are treated as metres.
        Dim distance As Double = 0
        Dim amount_distance As Double = 0
        ' Speed-band sums for the mileage report: _10 for speed up to 20, _20 for above 20 up to
        ' 60, _30 for above 60 up to 100, and _40 for above 100.
        Dim amount_distance_10 As Double = 0
        Dim amount_distance_20 As Double = 0
        Dim amount_distance_30 As Double = 0
        Dim amount_distance_40 As Double = 0
        ' Speed of the latest row that had one. An empty speed cell keeps the previous value, and
        ' the value is reset to 0 for each object.
        Dim speed_data As Double = 0

        Try
            ' The grid and the controls handled by elem_disable stay off while the report is
            ' built; the second Try at the end turns them back on with elem_anable.
            DataGridView_report.Enabled = False
            elem_disable()

            cmd7.Connection = conn
            ' The pickers' display text is stored in the form-level fields and sent as string
            ' parameters to every query in this click.
            from_date = DateTimePicker_from.Text
            to_date = DateTimePicker_to.Text


            '''ЗВІТ В РОЗРІЗІ ПОКАЗНИКУ''''
            If ComboBox_report_type.SelectedIndex = 2 Then

                ' This report needs one specific object and one specific sensor. Index 0 in either
                ' list is rejected with a message in the interface language, and the grid is left
                ' untouched.
                If ((ComboBox_report_object_list.SelectedIndex = 0) Or (ComboBox_report_sensor.SelectedIndex = 0)) Then

                    If ComboBox_report_object_list.SelectedIndex = 0 Then

                        If gui_lang = "UA" Then MsgBox("Необхідно вибрати один об'єкт!")
                        If gui_lang = "RU" Then MsgBox("Необходимо выбрать один объект!")
                        If gui_lang = "EN" Then MsgBox("Select one object!")

                    Else

                        If gui_lang = "UA" Then MsgBox("Необхідно вказати сенсор!")
                        If gui_lang = "RU" Then MsgBox("Необходимо выбрать датчик!")
                        If gui_lang = "EN" Then MsgBox("Select one sensor!")

                    End If
                Else
                    ' Column order used by index below: 0 name, 1 minimum, 2 average, 3 maximum,
                    ' and 4 the sensor id for the second query, which is hidden at the end.
                    DataGridView_report.Rows.Clear()
                    DataGridView_report.Columns.Clear()
                    If gui_lang = "UA" Then DataGridView_report.Columns.Add("sensor", "Назва")
                    If gui_lang = "RU" Then DataGridView_report.Columns.Add("sensor", "Название")
                    If gui_lang = "EN" Then DataGridView_report.Columns.Add("sensor", "Title")

                    If gui_lang = "UA" Then DataGridView_report.Columns.Add("min", "Мінімум")
                    If gui_lang = "RU" Then DataGridView_report.Columns.Add("min", "Минимум")
                    If gui_lang = "EN" Then DataGridView_report.Columns.Add("min", "Minimum")

                    If gui_lang = "UA" Then DataGridView_report.Columns.Add("average", "Середнє")
                    If gui_lang = "RU" Then DataGridView_report.Columns.Add("average", "Среднее")
                    If gui_lang = "EN" Then DataGridView_report.Columns.Add("average", "Average")

                    If gui_lang = "UA" Then DataGridView_report.Columns.Add("max", "Максимум")
                    If gui_lang = "RU" Then DataGridView_report.Columns.Add("max", "Максимум")
                    If gui_lang = "EN" Then DataGridView_report.Columns.Add("max", "Maximum")


                    DataGridView_report.Columns.Add("id", "sensor_id")
                    ' The device code is read from the parallel list's Text, so that list is
                    ' expected to follow the object list's selection.
                    objekt = ComboBox_report_object_list.Text.ToString
                    objekt_dev_code = ComboBox_report_object_device_code_list.Text.ToString

                    sSQL = ""

                    ' The three language branches differ only in the sensor-name table:
                    ' sensors_ua, sensors or sensors_en.
                    If gui_lang = "UA" Then

                        ' Takes the latest event (highest event_id) of the device in the date
                        ' range, lists the distinct sensor ids in its details, and keeps the one
                        ' matching the chosen sensor together with its name. A row therefore
                        ' appears only if that latest event carries the sensor; otherwise the grid
                        ' stays empty and no statistics run.
                        sSQL = "select s.sensor, r.sensorid from sensors_ua s, " _
                            & "(select DISTINCT(d.sensor_id) as sensorid " _
                            & "FROM events_details d, " _
                            & "(select  max(event_id) max_id " _
                            & "from events " _
                            & "where " _
                            & "(device_code=@dev_code) and (insert_date BETWEEN @from_date and @to_date) " _
                            & ") e " _
                            & "where (e.max_id=d.event_id) " _
                            & ") r " _
                            & "where (s.sensor_id=r.sensorid) and (s.sensor_id=@sensor_id) limit 10"


                    End If

                    If gui_lang = "RU" Then

                        sSQL = "select s.sensor, r.sensorid from sensors s, " _
                            & "(select DISTINCT(d.sensor_id) as sensorid " _
                            & "FROM events_details d, " _
                            & "(select  max(event_id) max_id " _
                            & "from events " _
                            & "where " _
                            & "(device_code=@dev_code) and (insert_date BETWEEN @from_date and @to_date) " _
                            & ") e " _
                            & "where (e.max_id=d.event_id) " _
                            & ") r " _
                            & "where (s.sensor_id=r.sensorid) and (s.sensor_id=@sensor_id) limit 10"

                    End If

                    If gui_lang = "EN" Then

                        sSQL = "select s.sensor, r.sensorid from sensors_en s, " _
                            & "(select DISTINCT(d.sensor_id) as sensorid " _
                            & "FROM events_details d, " _
                            & "(select  max(event_id) max_id " _
                            & "from events " _
                            & "where " _
                            & "(device_code=@dev_code) and (insert_date BETWEEN @from_date and @to_date) " _
                            & ") e " _
                            & "where (e.max_id=d.event_id) " _
                            & ") r " _
                            & "where (s.sensor_id=r.sensorid) and (s.sensor_id=@sensor_id) limit 10"

                    End If


                    RichTextBox1.Text = sSQL
                    cmd7.CommandText = sSQL
                    ' @row_sensor_id is added here with DBNull, so the per-row query below only
                    ' has to set its Value; the first query does not use it.
                    cmd7.Parameters.Clear()
                    cmd7.Parameters.AddWithValue("@from_date", from_date)
                    cmd7.Parameters.AddWithValue("@to_date", to_date)
                    cmd7.Parameters.AddWithValue("@dev_code", objekt_dev_code)
                    cmd7.Parameters.AddWithValue("@sensor_id", ComboBox_report_sensor_id.Text.ToString)
                    cmd7.Parameters.AddWithValue("@row_sensor_id", DBNull.Value)
                    drd = cmd7.ExecuteReader
                    ' j restarts at 0 because the grid was just cleared, so row j - 1 is the row
                    ' added in each pass.
                    j = 0

                    While drd.Read

                        DataGridView_report.Rows.Add(1)
                        j += 1
                        DataGridView_report.Item(0, j - 1).Value = drd.GetValue(0)
                        ' The sensor id goes into hidden column 4, where the per-row query reads
                        ' it back.
                        DataGridView_report.Item(4, j - 1).Value = drd.GetValue(1)


                    End While
                    ' The reader must be closed before cmd7 runs again on the same connection.
                    drd.Close()

                    ' For each sensor row, a second query aggregates that sensor's values over the
                    ' object's events in range. The grid's new-row placeholder, if shown, is
                    ' skipped.
                    For Each rRow As DataGridViewRow In DataGridView_report.Rows

                        If Not rRow.IsNewRow Then

                            ' The inner select caps the device's events at 200000 ids; min, max
                            ' and avg are then taken over the sensor's detail rows for those
                            ' events. With no matching rows the aggregates return one row of
                            ' nulls, so the cells receive DBNull.
                            sSQL = "select " _
                                & " min(d.data_value), " _
                                & " max(d.data_value)," _
                                & " avg(d.data_value) as data " _
                                & "FROM events_details d, " _
                                & "(select event_id from events where  (insert_date BETWEEN @from_date and @to_date) and (device_code=@dev_code) " _
                                & " limit " & 200000 & " ) e " _
                                & "where (d.sensor_id=@row_sensor_id" _
                                & ") and (e.event_id=d.event_id) limit 10"

                            RichTextBox1.Text = sSQL

                            cmd7.CommandText = sSQL
                            ' Only this parameter changes; the dates and device code stay as set
                            ' for the first query.
                            cmd7.Parameters("@row_sensor_id").Value = DataGridView_report.Item(4, rRow.Index).Value

                            drd = cmd7.ExecuteReader

                            While drd.Read
                                ' The select returns min, max and avg in that order, so column 2
                                ' (average) takes index 2 and column 3 (maximum) takes index 1.
                                DataGridView_report.Item(1, rRow.Index).Value = drd.GetValue(0)
                                DataGridView_report.Item(2, rRow.Index).Value = drd.GetValue(2)
                                DataGridView_report.Item(3, rRow.Index).Value = drd.GetValue(1)

                            End While

                            drd.Close()

                        End If
                    Next

                    DataGridView_report.RowHeadersWidth = 30

                    ' Only the visible columns get fixed widths; column 4 is hidden below.
                    DataGridView_report.Columns(0).Width = 180
                    DataGridView_report.Columns(1).Width = 120
                    DataGridView_report.Columns(2).Width = 120
                    DataGridView_report.Columns(3).Width = 120

                    DataGridView_report.Columns(4).Visible = False

                End If

            End If

            ''''ЗВІТ В РОЗРІЗІ ОБ'ЄКТА'''
            If ComboBox_report_type.SelectedIndex = 1 Then

                ' Segment report: one row per closed motion or parking segment, plus a final row
                ' per object for the segment still open when its data ends.
                DataGridView_report.Rows.Clear()
                DataGridView_report.Columns.Clear()

                ' Columns used by index below: 0 object, 1 type, 2 start, 3 stop, 4 duration, 5
                ' km, 6 address, 7 latitude, 8 longitude, 9 report time.
                If gui_lang = "UA" Then DataGridView_report.Columns.Add("Object", "Об'єкт")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("Object", "Объект")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("Object", "Object")


                If gui_lang = "UA" Then DataGridView_report.Columns.Add("type", "Тип")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("type", "Тип")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("type", "Type")


                If gui_lang = "UA" Then DataGridView_report.Columns.Add("start", "Початок")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("start", "Начало")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("start", "Start")


                If gui_lang = "UA" Then DataGridView_report.Columns.Add("stop", "Кінець")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("stop", "Конец")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("stop", "Stop")


                If gui_lang = "UA" Then DataGridView_report.Columns.Add("period", "Інтервал")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("period", "Интервал")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("period", "Interval")


                If gui_lang = "UA" Then DataGridView_report.Columns.Add("trip", "Пробіг, км")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("trip", "Пробег, км")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("trip", "Distance, km")


                If gui_lang = "UA" Then DataGridView_report.Columns.Add("adrr", "Адреса")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("adrr", "Адрес")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("adrr", "Address")


                If gui_lang = "UA" Then DataGridView_report.Columns.Add("lat", "Широта, гр")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("lat", "Широта, гр")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("lat", "Latitude, degree")

                If gui_lang = "UA" Then DataGridView_report.Columns.Add("lon", "Довгота, гр")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("lon", "Долгота, гр")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("lon", "Longitude, degree")

                If gui_lang = "UA" Then DataGridView_report.Columns.Add("report_data", "Час формування звіту")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("report_data", "Время формирования отчета")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("report_data", "Time of report generation")

                ' Item 0 is excluded. When it or nothing is selected, every object from index 1 on
                ' is reported; when a real object is selected, the loop runs once for it.
                count_obj_id = ComboBox_report_object_list.Items.Count - 1

                If ComboBox_report_object_list.SelectedIndex > 0 Then

                    objekt = ComboBox_report_object_list.Text.ToString
                    objekt_dev_code = ComboBox_report_object_device_code_list.Text.ToString
                    count_obj_id = 1
                    not_all_obj = True

                End If
                j = 0

                ' List items are read by index, so the device-code list must hold each code at the
                ' same index as its object name.
                For i = 1 To count_obj_id
                    If not_all_obj = False Then

                        objekt_dev_code = ComboBox_report_object_device_code_list.Items(i).ToString
                        objekt = ComboBox_report_object_list.Items(i).ToString

                    End If
                    ' Per-object state is reset so times and distance do not carry over. j is not
                    ' reset, so rows for all objects accumulate in one grid.
                    before_record_time = ""
                    record_time = ""
                    before_parking_coord_lon = ""
                    before_parking_coord_lat = ""
                    distance = 0
                    amount_distance = 0
                    speed_data = 0

                    ' There is no ORDER BY: rows come in the server's order, capped at 200000, and
                    ' are sorted by insert_date in memory below. Columns after speed are fetched
                    ' but not read.
                    sSQL = "SELECT " _
                     & " e.insert_date, e.lon, e.lat, e.speed, e.sat_number, e.gps_validity, e.device_code " _
                     & "FROM events e where (e.insert_date BETWEEN @from_date and @to_date) and (e.device_code=@dev_code) " _
                     & "  limit " & 200000
                    RichTextBox1.Text = sSQL

                    first_time_stoyanka = False
                    first_time_move = False

                    dtx = New DataTable

                    ' A new adapter for each object fills dtx over conn with this object's device
                    ' code.
                    Dim da As New MySqlDataAdapter(sSQL, conn)
                    da.SelectCommand.Parameters.AddWithValue("@from_date", from_date)
                    da.SelectCommand.Parameters.AddWithValue("@to_date", to_date)
                    da.SelectCommand.Parameters.AddWithValue("@dev_code", objekt_dev_code)
                    da.Fill(dtx)
                    Dim drowsx As DataRow
                    Dim drowsxArr() As DataRow
                    ' An empty filter with a sort expression returns every row, ordered by
                    ' insert_date ascending; the state machine depends on that order.
                    drowsxArr = dtx.Select("", "insert_date")


                    For Each drowsx In drowsxArr
                        ' The first row opens the first segment. Its time is the segment start,
                        ' its position is the parking position, and its speed decides the type:
                        ' motion at or above SPEED_MIN, otherwise parking. For example, a first
                        ' row at 08:00 with speed 0 opens a parking segment starting at 08:00.
                        If first_time_stoyanka = False Then
                            before_record_time = drowsx.Item(0).ToString
                            first_time_stoyanka = True
                            parking_coord_lon = drowsx.Item(1).ToString
                            parking_coord_lat = drowsx.Item(2).ToString
                            speed_text = drowsx.Item(3).ToString
                            If Not (speed_text.Equals("")) Then
                                ' speed_data is a Double, so the string is converted implicitly. A
                                ' non-numeric speed throws and ends the report through the Catch.
                                speed_data = speed_text
                            End If
                            amount_distance = 0
                            first_time_move = False
                            If speed_data >= SPEED_MIN Then
                                first_time_move = True
                            End If
                            stoyanka_na_chekanii = False
                            dvizhenie_na_chekanii = False
                            next_time = ""
                        Else

                            record_time = drowsx.Item(0).ToString

                            next_parking_coord_lon = drowsx.Item(1).ToString
                            next_parking_coord_lat = drowsx.Item(2).ToString
                            speed_text = drowsx.Item(3).ToString

                            If speed_text <> "" Then
                                speed_data = speed_text
                            End If

                            ' The position follows each row unless a switch is pending. While one
                            ' is pending, it stays at the row where the switch began, and that
                            ' becomes the recorded parking position.
                            If stoyanka_na_chekanii = False And dvizhenie_na_chekanii = False Then
                                parking_coord_lon = next_parking_coord_lon
                                parking_coord_lat = next_parking_coord_lat
                            End If

                            ' In a parking segment, speed strictly above SPEED_MIN starts or tests
                            ' a pending switch to motion; speed at or below it cancels the pending
                            ' switch.
                            If first_time_move = False Then
                                If speed_data > SPEED_MIN Then
                                    If stoyanka_na_chekanii = True Then
                                        ' The switch is confirmed once the time since its first
                                        ' row exceeds MIN_DVIZHENIE_LEN seconds. Example: parking
                                        ' since 08:00, speed first above SPEED_MIN at 08:30
                                        ' (next_time), and a row at 08:33, 180 s later. If 180
                                        ' exceeds MIN_DVIZHENIE_LEN, a Parking row for 08:00–08:30
                                        ' is written and motion starts at 08:30.
                                        If (CDate(record_time) - CDate(next_time)).TotalSeconds > MIN_DVIZHENIE_LEN Then
                                            record_time = next_time
                                            DataGridView_report.Rows.Add(1)
                                            j += 1
                                            DataGridView_report.Item(0, j - 1).Value = objekt
                                            If gui_lang = "UA" Then DataGridView_report.Item(1, j - 1).Value = "Стоянка"
                                            If gui_lang = "RU" Then DataGridView_report.Item(1, j - 1).Value = "Стоянка"
                                            If gui_lang = "EN" Then DataGridView_report.Item(1, j - 1).Value = "Parking"

                                            DataGridView_report.Item(2, j - 1).Value = before_record_time
                                            DataGridView_report.Item(3, j - 1).Value = record_time

                                            ' Duration is the TimeSpan from subtracting the two
                                            ' parsed dates.
                                            DataGridView_report.Item(4, j - 1).Value = CDate(record_time) - CDate(before_record_time)
                                            DataGridView_report.Item(7, j - 1).Value = parking_coord_lat
                                            DataGridView_report.Item(8, j - 1).Value = parking_coord_lon

                                            DataGridView_report.Item(9, j - 1).Value = Format(Now(), "dd.MM.yyyy HH:mm:ss")

                                            ' The motion segment starts at the switch point with
                                            ' no distance and no previous point, so distance
                                            ' counting begins fresh.
                                            before_record_time = record_time
                                            amount_distance = 0
                                            before_parking_coord_lon = ""
                                            before_parking_coord_lat = ""

                                            first_time_move = True
                                            stoyanka_na_chekanii = False
                                            dvizhenie_na_chekanii = False
                                            next_time = ""
                                        End If
                                    Else
                                        ' First row above SPEED_MIN: record when it happened and
                                        ' wait for later rows to confirm it.
                                        stoyanka_na_chekanii = True
                                        next_time = record_time
                                    End If
                                Else
                                    ' Speed fell back to SPEED_MIN or below, so the parking
                                    ' segment simply continues.
                                    stoyanka_na_chekanii = False
                                    dvizhenie_na_chekanii = False
                                    next_time = ""
                                End If


                            Else

                                ' In a motion segment, a row with both coordinates and speed above
                                ' SPEED_MIN adds the distance from the last counted point; the
                                ' first such point only becomes the previous point. Slower rows
                                ' leave the previous point in place, so the next counted step
                                ' spans from the last fast row.
                                If Not (parking_coord_lon = "" Or parking_coord_lat = "") And speed_data > SPEED_MIN Then

                                    If Not (before_parking_coord_lon = "" Or before_parking_coord_lat = "") Then

                                        distance = calculateDistance(CDbl(before_parking_coord_lat), CDbl(before_parking_coord_lon), CDbl(parking_coord_lat), CDbl(parking_coord_lon))
                                        amount_distance += distance

                                    End If
                                    before_parking_coord_lon = parking_coord_lon
                                    before_parking_coord_lat = parking_coord_lat

                                End If

                                ' Speed strictly below SPEED_MIN starts or tests a pending switch
                                ' to parking; at or above it, the pending switch is cancelled.
                                If speed_data < SPEED_MIN Then
                                    If dvizhenie_na_chekanii = True Then
                                        ' Confirmed when the slow stretch has lasted more than
                                        ' MIN_STOYANKA_LEN seconds since next_time. The Motion row
                                        ' then ends at next_time and carries the distance in km
                                        ' with one decimal; for example, 12345 m is shown as 12.3.
                                        If (CDate(record_time) - CDate(next_time)).TotalSeconds > MIN_STOYANKA_LEN Then
                                            record_time = next_time
                                            DataGridView_report.Rows.Add(1)
                                            j += 1
                                            DataGridView_report.Item(0, j - 1).Value = objekt
                                            If gui_lang = "UA" Then DataGridView_report.Item(1, j - 1).Value = "Рух"
                                            If gui_lang = "RU" Then DataGridView_report.Item(1, j - 1).Value = "Движение"
                                            If gui_lang = "EN" Then DataGridView_report.Item(1, j - 1).Value = "Motion"

                                            DataGridView_report.Item(2, j - 1).Value = before_record_time
                                            DataGridView_report.Item(3, j - 1).Value = record_time
                                            DataGridView_report.Item(4, j - 1).Value = CDate(record_time) - CDate(before_record_time)
                                            DataGridView_report.Item(5, j - 1).Value = Format(amount_distance / 1000, "0.0")
                                            DataGridView_report.Item(9, j - 1).Value = Format(Now(), "dd.MM.yyyy HH:mm:ss")

                                            ' Parking starts at the switch point, and distance
                                            ' state is cleared for the next motion segment.
                                            before_record_time = record_time

                                            amount_distance = 0
                                            before_parking_coord_lon = ""
                                            before_parking_coord_lat = ""
                                            first_time_move = False
                                            stoyanka_na_chekanii = False
                                            dvizhenie_na_chekanii = False
                                            next_time = ""

                                        End If
                                    Else
                                        ' First row below SPEED_MIN: record its time and wait for
                                        ' confirmation.
                                        dvizhenie_na_chekanii = True
                                        next_time = record_time

                                    End If

                                Else
                                    stoyanka_na_chekanii = False
                                    dvizhenie_na_chekanii = False
                                    next_time = ""
                                End If

                            End If

                        End If
                    Next

                    ' Once the rows run out, one more row is added per object. It is either a
                    ' no-data marker when no row was read, or the segment still open, typed by
                    ' first_time_move.
                    DataGridView_report.Rows.Add(1)
                    j += 1
                    DataGridView_report.Item(0, j - 1).Value = objekt
                    If before_record_time.Equals("") Then
                        If gui_lang = "UA" Then DataGridView_report.Item(2, j - 1).Value = "дані відсутні"
                        If gui_lang = "RU" Then DataGridView_report.Item(2, j - 1).Value = "данные отсутствуют"
                        If gui_lang = "EN" Then DataGridView_report.Item(2, j - 1).Value = "data not available"

                        DataGridView_report.Item(1, j - 1).Value = "-"
                    Else

                        ' record_time is empty only when a single row was read; the open segment
                        ' then runs to the current time.
                        If record_time.Equals("") Then

                            record_time = Now().ToString

                        End If

                        If first_time_move = True Then

                            If gui_lang = "UA" Then DataGridView_report.Item(1, j - 1).Value = "Рух"
                            If gui_lang = "RU" Then DataGridView_report.Item(1, j - 1).Value = "Движение"
                            If gui_lang = "EN" Then DataGridView_report.Item(1, j - 1).Value = "Motion"

                        Else

                            If gui_lang = "UA" Then DataGridView_report.Item(1, j - 1).Value = "Стоянка"
                            If gui_lang = "RU" Then DataGridView_report.Item(1, j - 1).Value = "Стоянка"
                            If gui_lang = "EN" Then DataGridView_report.Item(1, j - 1).Value = "Parking"

                        End If

                        DataGridView_report.Item(2, j - 1).Value = before_record_time
                        DataGridView_report.Item(3, j - 1).Value = record_time
                        ' The duration is from the open segment's start to record_time, the last
                        ' time reached in the loop.
                        DataGridView_report.Item(4, j - 1).Value = CDate(record_time) - CDate(before_record_time)

                        ' Motion rows get the distance; parking rows get the frozen position
                        ' instead.
                        If first_time_move = True Then

                            DataGridView_report.Item(5, j - 1).Value = Format(amount_distance / 1000, "0.0")

                        Else

                            DataGridView_report.Item(7, j - 1).Value = parking_coord_lat
                            DataGridView_report.Item(8, j - 1).Value = parking_coord_lon

                        End If

                    End If
                    ' The report time is written on every final row, including the no-data row.
                    DataGridView_report.Item(9, j - 1).Value = Format(Now(), "dd.MM.yyyy HH:mm:ss")

                Next

                DataGridView_report.RowHeadersWidth = 30

                DataGridView_report.Columns(0).Width = 120
                DataGridView_report.Columns(1).Width = 80
                DataGridView_report.Columns(2).Width = 120
                DataGridView_report.Columns(3).Width = 120
                DataGridView_report.Columns(9).Width = 120


            End If

            If ComboBox_report_type.SelectedIndex = 0 Then

                ' Mileage report: one row per object with the first and last timestamps, the total
                ' distance and the distance split by speed band.
                DataGridView_report.Rows.Clear()
                DataGridView_report.Columns.Clear()

                ' Columns used by index below: 0 object, 1 start, 2 stop, 3 total, 4 to 7 the four
                ' speed bands, and 8 report time.
                If gui_lang = "UA" Then DataGridView_report.Columns.Add("Object", "Об'єкт")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("Object", "Объект")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("Object", "Object")


                If gui_lang = "UA" Then DataGridView_report.Columns.Add("start", "Початок")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("start", "Начало")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("start", "Start")


                If gui_lang = "UA" Then DataGridView_report.Columns.Add("stop", "Кінець")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("stop", "Конец")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("stop", "Stop")

                If gui_lang = "UA" Then DataGridView_report.Columns.Add("Total", "Загальний пробіг, км")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("Total", "Общий пробег, км")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("Total", "Total distance, km")

                If gui_lang = "UA" Then DataGridView_report.Columns.Add("less_20", "Пробіг зі швидкістю менше 20 км/г, км")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("less_20", "Пробег со скоростью меньше 20 км/ч, км")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("less_20", "Distance at a speed of less than 20 km/h, km")

                If gui_lang = "UA" Then DataGridView_report.Columns.Add("20_60", "Пробіг зі швидкістю в діапазоні 20-60 км/г, км")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("20_60", "Пробег со скоростью в диапазоне 20-60 км/ч, км")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("20_60", "Distance with a speed in the range of 20-60 km/h, km")

                If gui_lang = "UA" Then DataGridView_report.Columns.Add("60_100", "Пробіг зі швидкістю в діапазоні 60-100 км/г, км")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("60_100", "Пробег со скоростью в диапазоне 60-100 км/ч, км")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("60_100", "Distance with a speed in the range of 60-100 km/h, km")

                If gui_lang = "UA" Then DataGridView_report.Columns.Add("more_100", "Пробіг зі швидкістю вище 100 км/г, км")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("more_100", "Пробег со скоростью выше 100 км/ч, км")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("more_100", "Distance at a speed higher than 100 km/h, km")

                If gui_lang = "UA" Then DataGridView_report.Columns.Add("report_data", "Час формування звіту")
                If gui_lang = "RU" Then DataGridView_report.Columns.Add("report_data", "Время формирования отчета")
                If gui_lang = "EN" Then DataGridView_report.Columns.Add("report_data", "Time of report generation")

                ' Same selection rule as the segment report: index 0 or nothing means all objects
                ' from index 1 on, and a real selection means one pass.
                count_obj_id = ComboBox_report_object_list.Items.Count - 1

                If ComboBox_report_object_list.SelectedIndex > 0 Then

                    objekt = ComboBox_report_object_list.Text.ToString
                    objekt_dev_code = ComboBox_report_object_device_code_list.Text.ToString
                    count_obj_id = 1
                    not_all_obj = True

                End If

                For i = 1 To count_obj_id
                    If not_all_obj = False Then

                        objekt_dev_code = ComboBox_report_object_device_code_list.Items(i).ToString
                        objekt = ComboBox_report_object_list.Items(i).ToString

                    End If

                    ' All per-object sums and times are reset here, so each object's row holds
                    ' only its own data.
                    before_parking_coord_lon = ""
                    before_parking_coord_lat = ""

                    before_record_time = ""
                    record_time = ""
                    distance = 0

                    amount_distance = 0
                    amount_distance_10 = 0
                    amount_distance_20 = 0
                    amount_distance_30 = 0
                    amount_distance_40 = 0
                    speed_data = 0

                    ' Same unordered, capped fetch as the segment report; sorting happens in
                    ' memory below.
                    sSQL = "SELECT " _
                        & " e.insert_date, e.lon, e.lat, e.speed, e.sat_number, e.gps_validity, e.device_code " _
                        & "FROM events e where (e.insert_date BETWEEN @from_date and @to_date) and (e.device_code=@dev_code ) " _
                        & " limit " & 200000

                    RichTextBox1.Text = sSQL

                    dtx = New DataTable

                    Dim da As New MySqlDataAdapter(sSQL, conn)
                    da.SelectCommand.Parameters.AddWithValue("@from_date", from_date)
                    da.SelectCommand.Parameters.AddWithValue("@to_date", to_date)
                    da.SelectCommand.Parameters.AddWithValue("@dev_code", objekt_dev_code)
                    da.Fill(dtx)
                    Dim drowsx As DataRow
                    Dim drowsxArr() As DataRow
                    ' Sorted ascending by insert_date, so the first and last rows give the period
                    ' boundaries.
                    drowsxArr = dtx.Select("", "insert_date")
                    first_time_stoyanka = False


                    For Each drowsx In drowsxArr
                        ' The first row's time is the start. Every later row overwrites
                        ' record_time, so after the loop it holds the last row's time, or stays
                        ' empty when only one row existed.
                        If first_time_stoyanka = False Then
                            before_record_time = drowsx.Item(0).ToString
                            first_time_stoyanka = True
                        Else
                            record_time = drowsx.Item(0).ToString

                        End If
                        ' Position and speed are read from every row here, including the first.
                        parking_coord_lon = drowsx.Item(1).ToString
                        parking_coord_lat = drowsx.Item(2).ToString
                        speed_text = drowsx.Item(3).ToString
                        If speed_text <> "" Then
                            speed_data = speed_text
                        End If

                        ' Distance counts only for rows with both coordinates and speed at or
                        ' above SPEED_MIN. The step from the previous counted point is credited to
                        ' the band of the current row's speed.
                        If Not (parking_coord_lon = "" Or parking_coord_lat = "") And speed_data >= SPEED_MIN Then

                            If Not (before_parking_coord_lon = "" Or before_parking_coord_lat = "") Then

                                distance = calculateDistance(CDbl(before_parking_coord_lat), CDbl(before_parking_coord_lon), CDbl(parking_coord_lat), CDbl(parking_coord_lon))
                                amount_distance += distance

                                ' Example: a 1500 m step at speed 45 adds 1500 to both
                                ' amount_distance and amount_distance_20, shown as 1.5 in both
                                ' columns. The bands cover every numeric speed without overlap, so
                                ' they add up to the total.
                                If speed_data <= 20 Then
                                    amount_distance_10 += distance
                                End If

                                If speed_data > 20 And speed_data <= 60 Then
                                    amount_distance_20 += distance
                                End If

                                If speed_data > 60 And speed_data <= 100 Then
                                    amount_distance_30 += distance
                                End If

                                If speed_data > 100 Then
                                    amount_distance_40 += distance
                                End If
                            End If

                            before_parking_coord_lon = parking_coord_lon
                            before_parking_coord_lat = parking_coord_lat

                        End If

                    Next

                    ' One row per object, addressed as i - 1 instead of j, because the loop adds
                    ' exactly one row per pass and i starts at 1.
                    DataGridView_report.Rows.Add(1)

                    DataGridView_report.Item(0, i - 1).Value = objekt

                    ' No rows for this object: the start cell gets the no-data text and the
                    ' distance cells stay empty.
                    If before_record_time.Equals("") Then

                        If gui_lang = "UA" Then DataGridView_report.Item(1, i - 1).Value = Format("дані відсутні", "")
                        If gui_lang = "RU" Then DataGridView_report.Item(1, i - 1).Value = Format("данные отсутствуют", "")
                        If gui_lang = "EN" Then DataGridView_report.Item(1, i - 1).Value = Format("data not available", "")

                    Else

                        DataGridView_report.Item(1, i - 1).Value = before_record_time
                        DataGridView_report.Item(2, i - 1).Value = record_time
                        ' Sums are converted from metres to km and shown with one decimal.
                        DataGridView_report.Item(3, i - 1).Value = Format((amount_distance / 1000), "0.0")
                        DataGridView_report.Item(4, i - 1).Value = Format((amount_distance_10 / 1000), "0.0")
                        DataGridView_report.Item(5, i - 1).Value = Format((amount_distance_20 / 1000), "0.0")
                        DataGridView_report.Item(6, i - 1).Value = Format((amount_distance_30 / 1000), "0.0")
                        DataGridView_report.Item(7, i - 1).Value = Format((amount_distance_40 / 1000), "0.0")

                    End If

                    DataGridView_report.Item(8, i - 1).Value = Format(Now(), "dd.MM.yyyy HH:mm:ss")

                Next

                DataGridView_report.RowHeadersWidth = 30
                DataGridView_report.Columns(0).Width = 120
                DataGridView_report.Columns(1).Width = 120
                DataGridView_report.Columns(2).Width = 120
                DataGridView_report.Columns(8).Width = 120

            End If

        Catch ex As Exception
            ' Any failure ends the report with its message, with the rows added so far kept. The
            ' reader is closed so the shared connection can run the next query.
            If drd IsNot Nothing Then

                drd.Close()

            End If
            MsgBox(ex.Message)
        End Try

        ' Runs after the report whether it succeeded or failed. Any error while re-enabling the
        ' controls is ignored.
        Try

            DataGridView_report.Enabled = True
            elem_anable()

        Catch ex As Exception

        End Try


    End Sub


End Class
