' Builds a standalone HTML page that hosts a Google Maps view and defines JavaScript helpers for
' markers, info windows, circles, a polyline and a traffic layer, then shows it in WebView2 when
' the first map type is selected. The same form also closes the database connection on exit,
' recolors three grids after their headers are clicked to sort, and handles report cell clicks. A
' report click either redraws the map or queries one sensor's values from MySQL and charts them in
' a separate form. These routines share the file-system objects, the connection conn and the
' from_date and to_date fields.
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.Data

Partial Public Class Form_main
    Inherits System.Windows.Forms.Form

    '------------------ google map ----------------------

    Private Sub google_map_template()
        '------------ create a template for google map
        Try
            '----------------Create a template
            fs = CreateObject("Scripting.FileSystemObject")
            ' The absolute path is needed twice: for writing the file and for building the
            ' WebView2 Uri, which would not accept a relative path.
            f_r_name = fs.GetAbsolutePathName(GOOGLE_FILE)
            ' CreateTextFile overwrites an existing file, so creating and closing it empties any
            ' earlier page before the appends below.
            fs.CreateTextFile(f_r_name).Close()
            f = fs.GetFile(f_r_name)
            ' The page is written in the system default ANSI code page, so it is only as
            ' readable as that code page allows.
            ts = f.OpenAsTextStream(ForAppending, TristateUseDefault)
            ts.Write("<!DOCTYPE html>" & vbCrLf)
            ts.Write("<html>" & vbCrLf)
            ts.Write("<head>" & vbCrLf)
            ts.Write("<meta http-equiv=" & ChrW(34) & "X-UA-Compatible" & ChrW(34) & " content=" & ChrW(34) & "IE=edge,chrome=1" & ChrW(34) & ">" & vbCrLf)
            ts.Write("<meta name=" & ChrW(34) & "viewport" &
                     ChrW(34) & " content=" & ChrW(34) & "initial-scale=1.0, user-scalable=no" & ChrW(34) & ">" & vbCrLf)
            ' The declared charset must match the bytes the text stream actually writes, or the
            ' Cyrillic title and labels display wrongly.
            ts.Write("<meta charset=" & ChrW(34) & "windows-1251" & ChrW(34) & ">" & vbCrLf)
            ' Only UA, RU and EN produce a title; any other gui_lang value leaves the page without
            ' one.
            If gui_lang = "UA" Then ts.Write("<title>Відображення даних на карті</title>" & vbCrLf)
            If gui_lang = "RU" Then ts.Write("<title>Отображение данных на карте</title>" & vbCrLf)
            If gui_lang = "EN" Then ts.Write("<title>Displaying data on the map</title>" & vbCrLf)
            ts.Write("<style>" & vbCrLf)
            ts.Write("html, body {" & vbCrLf)
            ts.Write("height: 100%;" & vbCrLf)
            ts.Write("margin: 0;" & vbCrLf)
            ts.Write("padding: 0;" & vbCrLf)
            ts.Write("}" & vbCrLf)
            ts.Write("#map {" & vbCrLf)
            ts.Write("height: 100%;" & vbCrLf)
            ts.Write("}" & vbCrLf)
            ts.Write("</style>" & vbCrLf)
            ts.Write("</head>" & vbCrLf)
            ts.Write("<body>" & vbCrLf)
            ts.Write("<div id=" & ChrW(34) & "map" & ChrW(34) & "></div>" & vbCrLf)
            ts.Write("<script>" & vbCrLf)
            ' markers and infowindows are parallel arrays filled by the same index; circles is
            ' filled using circles_num.
            ts.Write("var markers = []; var circles = [];" & vbCrLf)
            ts.Write("var infowindows=[];" & vbCrLf)
            ts.Write("var map; var poly; var trafficLayer; var markers_num=0; var circles_num=0; var coordInfoWindow;" & vbCrLf)
            ts.Write("function initMap() {" & vbCrLf)
            ' The map opens at this fixed point with zoom 11, until SetCenter moves it.
            ts.Write("var myLatLng = {lat: 50.4544, lng: 30.4291};" & vbCrLf)
            ts.Write("map = new google.maps.Map(document.getElementById('map'), {" & vbCrLf)
            ts.Write("zoom: 11," & vbCrLf)
            ts.Write("center: myLatLng" & vbCrLf)
            ts.Write("});" & vbCrLf)
            ' One shared coordInfoWindow is reused for every map click, so at most one coordinate
            ' popup is open at a time.
            ts.Write("coordInfoWindow = new google.maps.InfoWindow(); map.addListener('click', ViewCoord);" & vbCrLf)
            ts.Write("}" & vbCrLf)
            ' ViewCoord, the click handler registered in initMap, shows the clicked point rounded
            ' to four decimals; for example, latitude 50.45441 shows as 50.4544.
            If gui_lang = "UA" Then ts.Write("function ViewCoord(evt) { coordInfoWindow.setPosition(evt.latLng); coordInfoWindow.setContent(" & ChrW(34) & "<p>Широта, гр: " & ChrW(34) & " + evt.latLng.lat().toFixed(4) + " & ChrW(34) & ", Довгота, гр: " & ChrW(34) & " + evt.latLng.lng().toFixed(4) + " & ChrW(34) & "</p>" & ChrW(34) & "); coordInfoWindow.open(map); }" & vbCrLf)
            If gui_lang = "RU" Then ts.Write("function ViewCoord(evt) { coordInfoWindow.setPosition(evt.latLng); coordInfoWindow.setContent(" & ChrW(34) & "<p>Широта, гр: " & ChrW(34) & " + evt.latLng.lat().toFixed(4) + " & ChrW(34) & ", Долгота, гр: " & ChrW(34) & " + evt.latLng.lng().toFixed(4) + " & ChrW(34) & "</p>" & ChrW(34) & "); coordInfoWindow.open(map); }" & vbCrLf)
            If gui_lang = "EN" Then ts.Write("function ViewCoord(evt) { coordInfoWindow.setPosition(evt.latLng); coordInfoWindow.setContent(" & ChrW(34) & "<p>Lat: " & ChrW(34) & " + evt.latLng.lat().toFixed(4) + " & ChrW(34) & ", Lot: " & ChrW(34) & " + evt.latLng.lng().toFixed(4) + " & ChrW(34) & "</p>" & ChrW(34) & "); coordInfoWindow.open(map); }" & vbCrLf)

            '------ add polyline
            ts.Write("function initPoly() {" & "clearPoly(); " & "var lineSymbol = {path: google.maps.SymbolPath.FORWARD_CLOSED_ARROW }; poly = new google.maps.Polyline ({icons: [{icon:lineSymbol, repeat: '100px', offset: '50%'}], strokeColor: '#FF0000', strokeOpacity: 1.0, strokeWeight: 3}); poly.setMap(map); }" & vbCrLf)
            ' initPoly calls clearPoly first, so starting a new line removes the old polyline from
            ' the map instead of leaving it drawn.
            ts.Write("function clearPoly() {if (poly!=null) {poly.setMap(null);}poly=null;}" & vbCrLf)
            ' Needs poly to exist, which means initPoly (or clearMap, which calls it) must have
            ' run; otherwise poly is null and getPath fails.
            ts.Write("function addLatLngPoly(lat,lon) {var path = poly.getPath();path.push(new google.maps.LatLng(lat, lon));}" & vbCrLf)
            '-----====== Adding Markers =====-
            ts.Write("function SetCenter(lat,lon) {map.setCenter(new google.maps.LatLng(lat, lon));}" & vbCrLf)
            ts.Write("function addMarker(lat,lon, title, info) {" & vbCrLf)
            ' count is copied into a local so the click closure opens the matching window; for
            ' example, the third marker keeps count 2 and opens infowindows[2] even after
            ' markers_num reaches 5.
            ts.Write("var count=markers_num; markers.push(new google.maps.Marker({" & vbCrLf)
            ts.Write("position: new google.maps.LatLng(lat, lon)," & vbCrLf)
            ts.Write("map: map," & vbCrLf)
            ts.Write("title: title" & vbCrLf)
            ts.Write("}));" & vbCrLf)
            ts.Write("infowindows.push( new google.maps.InfoWindow({" & vbCrLf)
            ts.Write("content: info" & vbCrLf)
            ' Limits each marker's info window to 300 pixels wide.
            ts.Write(", maxWidth: 300" & vbCrLf)
            ts.Write(" })); " & vbCrLf)
            ts.Write("markers[count].addListener('click', function() {" & vbCrLf)
            ts.Write("infowindows[count].open(map, markers[count]);" & vbCrLf)
            ts.Write("});" & vbCrLf)
            ts.Write("markers_num++;}" & vbCrLf)
            '-----====== Adding Circle =====-
            ts.Write("function addCircle(lat,lon, radius) {circles[circles_num] = new google.maps.Circle({strokeColor: '#FF0000', strokeOpacity: 0.7, strokeWeight: 2, fillColor:  '#FF0000', fillOpacity: 0.15, map: map, center: new google.maps.LatLng(lat, lon), radius:radius}); circles_num++; }" & vbCrLf)
            '-----====== Clearing Markers =====-
            ts.Write("function clearMap() {" & vbCrLf)
            ' Each marker is detached from the map before the arrays are replaced; emptying the
            ' arrays alone would leave the markers drawn.
            ts.Write("  for (var i = 0; i < markers.length; i++) {" & vbCrLf)
            ts.Write("    markers[i].setMap(null);" & vbCrLf)
            ts.Write(" }" & vbCrLf)
            ' Resets both counters to 0 so the next addMarker and addCircle write from index 0
            ' again. It also starts an empty polyline through initPoly.
            ts.Write(" markers = []; infowindows=[]; markers_num=0; initPoly(); for (var i = 0; i < circles.length; i++) {circles[i].setMap(null);} circles = []; circles_num=0;" & vbCrLf)
            ts.Write("}" & vbCrLf)
            ts.Write("function addTraffic() { trafficLayer = new google.maps.TrafficLayer();trafficLayer.setMap(map);}" & vbCrLf)
            ' Expects addTraffic to have run first; otherwise trafficLayer is undefined and setMap
            ' fails.
            ts.Write("function removeTraffic() {  trafficLayer.setMap(null);trafficLayer=null;}" & vbCrLf)
            ts.Write("</script>" & vbCrLf)
            ' With async defer and callback=initMap, the map exists only after the API script
            ' loads and calls initMap, so helpers invoked earlier find map unset.
            ts.Write("<script async defer" & vbCrLf)
            'With key
            ts.Write("src=" & ChrW(34) & "https://maps.googleapis.com/maps/api/js?v=3.27&key=YOUR_GOOGLE_MAPS_API_KEY&callback=initMap" & ChrW(34) & "></script>" & vbCrLf)
            ts.Write("</body>" & vbCrLf)
            ts.Write("</html>" & vbCrLf)

            ' Closing flushes the stream, so the page is complete on disk before WebView2 reads
            ' it.
            ts.Close() 'close file for edit

            ' Only map type index 0 loads the page; for other types the file is still written but
            ' not shown.
            If ComboBox_map_type.SelectedIndex = 0 Then WebView21.Source = New Uri(f_r_name) 'open WebView2
        Catch ex As Exception
            'ошибка при вызове карты
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Closes the connection only if one was created, then ends the process.
    ''' </summary>
    Private Sub menu_exit_Click(sender As Object, e As EventArgs) Handles menu_exit.Click
        'выход из программы
        If Not conn Is Nothing Then
            ' Closed explicitly because End below stops the program at once, without further
            ' cleanup.
            conn.Close()
        End If
        Me.Close()
        End
    End Sub

    ''' <summary>
    ''' A header click re-sorts the rows, so colors set per row must be applied again to match the
    ''' new order.
    ''' </summary>
    Private Sub DataGridView_text_color_sorted(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView_text_color.ColumnHeaderMouseClick
        'поменяли сортировку - пере раскрашиваем таблицу
        do_text_color()
    End Sub

    ''' <summary>
    ''' Same reason: sorting moves rows, so the object colors are reapplied.
    ''' </summary>
    Private Sub DataGridView_objects_data_sorted(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView_objects_data.ColumnHeaderMouseClick
        'поменяли сортировку - пере раскрашиваем таблицу
        do_objects_color()
    End Sub

    ''' <summary>
    ''' Same reason: sorting moves rows, so the event colors are reapplied.
    ''' </summary>
    Private Sub DataGridView_collected_data_sorted(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView_collected_data.ColumnHeaderMouseClick
        'поменяли сортировку - пере раскрашиваем таблицу
        do_event_replace_color()
    End Sub

    ''' <summary>
    ''' Handles a click in the report grid. Report type 1 redraws the map; report type 2 with a
    ''' sensor_id column opens a chart of that sensor's values.
    ''' </summary>
    Private Sub DataGridView_report_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView_report.CellClick
        '----------Выбрали сохраного объекта
        Dim datatable_tmp As New DataTable
        ' Disabled so further clicks cannot start another load while this one runs; it is enabled
        ' again at the end.
        DataGridView_report.Enabled = False

        Try
            ' Report type 1 reloads the map unless map info index 1 is selected.
            If ComboBox_report_type.SelectedIndex = 1 And Not ComboBox_map_info.SelectedIndex = 1 Then 'Loading table  and draw map
                load_map(True, REPORT_DATA)
            End If
            ' Runs only when the fifth column is headed sensor_id, which ensures that column index
            ' 4 holds the id read below.
            If ComboBox_report_type.SelectedIndex = 2 And DataGridView_report.Columns(4).HeaderText = "sensor_id" Then 'ERA
                'Имя прибора
                Dim object_name = ComboBox_report_object_list.Text.ToString
                Dim device_code = ComboBox_report_object_device_code_list.Text.ToString
                ' Uses the row of the first selected cell: column 0 gives the series name and
                ' column 4 the sensor id.
                Dim sensor_name As String = DataGridView_report.Item(0, DataGridView_report.SelectedCells(0).RowIndex).Value
                Dim sensor_id As String = DataGridView_report.Item(4, DataGridView_report.SelectedCells(0).RowIndex).Value
                ' The dates are taken as the pickers' displayed text and bound as query
                ' parameters.
                from_date = DateTimePicker_from.Text
                to_date = DateTimePicker_to.Text

                ' The inner query picks this device's events in the date range, the join keeps
                ' only this sensor's values, and the limit caps the result at 200000 rows; the
                ' query has no ORDER BY.
                Dim script = "select e.insert_date as date, d.data_value as data FROM events_details d, (select m.insert_date, m.event_id from events m where (m.insert_date BETWEEN @from_date and @to_date) and (m.device_code=@device_code)   ) e where (d.sensor_id=@sensor_id) and (e.event_id=d.event_id)  limit " & 200000
                RichTextBox1.Text = script
                Dim dataadapt_2 As New MySqlDataAdapter(script, conn)
                dataadapt_2.SelectCommand.Parameters.AddWithValue("@from_date", from_date)
                dataadapt_2.SelectCommand.Parameters.AddWithValue("@to_date", to_date)
                dataadapt_2.SelectCommand.Parameters.AddWithValue("@device_code", device_code)
                dataadapt_2.SelectCommand.Parameters.AddWithValue("@sensor_id", sensor_id)
                Dim ds_2 As New DataSet()
                dataadapt_2.Fill(ds_2, "table")
                ' Sorts the default view by date, because the query returns rows in no set order.
                ds_2.Tables("table").DefaultView.Sort = "date"
                'Chart

                Form_sensor_detals.Chart1.Series.Clear()
                ' Clearing both series and chart areas lets a repeated click replace the previous
                ' chart instead of adding to it.
                Form_sensor_detals.Chart1.ChartAreas.Clear()

                Dim ChartArea1 As New DataVisualization.Charting.ChartArea
                ChartArea1.Name = "Default"
                ' The X axis labels show time first, then date.
                ChartArea1.AxisX.LabelStyle.Format = "HH:mm -- dd.MM.yyyy"
                Form_sensor_detals.Chart1.ChartAreas.Add(ChartArea1)

                Dim Series1 As New DataVisualization.Charting.Series
                Series1.ChartArea = "Default"
                Series1.Name = sensor_name
                Series1.ChartType = DataVisualization.Charting.SeriesChartType.Line
                ' Indexed X values place points evenly by row order, so time gaps between readings
                ' are not drawn to scale.
                Series1.IsXValueIndexed = True
                Series1.XValueType = DataVisualization.Charting.ChartValueType.DateTime
                Series1.MarkerSize = 9
                Series1.MarkerStyle = DataVisualization.Charting.MarkerStyle.Diamond
                ' The tooltip shows each point's date and value.
                Series1.ToolTip = "#VALX: #VAL"
                Form_sensor_detals.Chart1.Series.Add(Series1)

                ' These members must match the query's aliases date and data; renaming either
                ' alias breaks the binding.
                Form_sensor_detals.Chart1.Series(sensor_name).XValueMember = "date"
                Form_sensor_detals.Chart1.Series(sensor_name).YValueMembers = "data"

                Form_sensor_detals.Chart1.DataSource = ds_2.Tables("table")
                ' The chart and the grid share one table, so they show the same rows.
                Form_sensor_detals.DataGridView_sensor_detals.DataSource = ds_2.Tables("table")
                Form_sensor_detals.Show()
            End If
        Catch ex As Exception
            ' Any failure in the map load, query or chart step is reported in a message box
            ' instead of being raised.
            MsgBox(ex.Message)
        End Try
        Try
            ' Runs even when the query or chart step failed, since the Try above catches every
            ' error.
            DataGridView_report.Enabled = True
        Catch ex As Exception

        End Try
    End Sub

End Class
