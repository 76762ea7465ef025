' Builds an HTML page that embeds a Yandex Maps API 1.1 script, using data from the
' collected-data, objects and report grids. It writes the page to the file named by YANDEX_FILE
' and shows it in WebView21 when the second map type is selected. load_map first writes a map
' center, then chooses what to draw from the ComboBox_map_info index and the source argument: one
' point, a route polyline with start and finish markers, markers for many rows, or one marker per
' object. The same points are passed to Google_Balun, Google_Circle, add_Poly and Map_Center.
' Every coordinate passes through MapNumber and every balloon through BalloonText before it is
' written into the script. The page is written in one forward pass through the shared fs, f,
' f_r_name and ts members, so the generated script runs its statements in the order they are
' written here.
Partial Public Class Form_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the whole map page in one pass. selection tells whether the grid's selected cell
    ''' decides the point, and source (compared with EVENT_DATA or REPORT_DATA) picks the grid. Each
    ''' drawing block below is guarded by its own If on ComboBox_map_info.SelectedIndex and source.
    ''' A later map.setCenter written into the script overrides an earlier one when the page runs,
    ''' so the last center written wins.
    ''' </summary>
    Private Sub load_map(selection As Boolean, source As Integer)

        ' Static means the value is set on the first call only and then kept between calls. It
        ' is the zoom argument of every setCenter written below.
        Static map_zoom As Integer = 10

        ' Any exception inside this block stops the page at that point and shows its message. The
        ' file is left holding only what was written before the failure.
        Try

            Dim data_lon, data_lat As String

            data_lon = ""
            data_lat = ""

            ' The start and end pairs collect the first and last drawn point of the multi-point
            ' modes. In the route mode they hold the start and finish markers. An empty string
            ' means "not found", and later blocks test for that.
            Dim end_lon, end_lat, start_lon, start_lat, obj_name As String

            end_lon = ""
            end_lat = ""
            start_lon = ""
            start_lat = ""
            obj_name = ""

            ' These strings are assigned only inside the mode blocks, from the grid row that is
            ' being drawn, and they are reused from row to row.
            Dim event_type, event_time, finish_time, start_time, speed, direction, satellites, accuracy As String

            ' The previous moving point of the route, used as the start of the next distance
            ' segment. It stays empty until the first point at or above SPEED_MIN.
            Dim prev_lon, prev_lat As String

            prev_lon = ""
            prev_lat = ""

            ' total_len adds up calculateDistance results over the route. It is divided by 1000
            ' for the km label in the finish balloon.
            Dim segment_len, total_len As Double

            segment_len = 0
            total_len = 0

            Dim balloon_content As String

            balloon_content = ""

            finish_time = ""
            start_time = ""

            ' Map_Clear runs before anything is gathered, so the Google_Balun, Google_Circle,
            ' add_Poly and Map_Center calls below start from its result.
            Map_Clear()

            ' fs, f_r_name, f and ts are class members, not locals. The final Try after the Catch
            ' closes ts through the same member.
            fs = CreateObject("Scripting.FileSystemObject")

            f_r_name = fs.GetAbsolutePathName(YANDEX_FILE)
            ' CreateTextFile with the overwrite argument omitted replaces an existing file, so
            ' every call starts the page from an empty file. Close releases that handle so GetFile
            ' and OpenAsTextStream can reopen the file.
            fs.CreateTextFile(f_r_name).Close()
            f = fs.GetFile(f_r_name)

            ' The file is opened for appending in the system default encoding. All writes below
            ' go after whatever CreateTextFile left in the file.
            ts = f.OpenAsTextStream(ForAppending, TristateUseDefault)

            ' The document is emitted top-down: doctype, head with the API script and the page
            ' script, then the body with the map container.
            ts.Write("<!DOCTYPE html>" & vbCrLf)
            ts.Write("<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)

            ts.Write("<head>" & vbCrLf)

            ' Only "UA", "RU" and "EN" write text. Any other gui_lang value gives no title and
            ' no myHtml line in the click handler, and balloon_content keeps its previous value.
            If gui_lang = "UA" Then
                ts.Write("<title>Відображення даних на карті</title>" & vbCrLf)
            End If

            If gui_lang = "RU" Then
                ts.Write("<title>Отображение данных на карте</title>" & vbCrLf)
            End If

            If gui_lang = "EN" Then
                ts.Write("<title>Displaying data on the map</title>" & vbCrLf)
            End If

            ' Loads version 1.1 of the public map API. The YMaps object used by every later script
            ' line comes from here.
            ts.Write("<script src=""https://api-maps.yandex.ru/1.1/index.xml"" type=""text/javascript""></script>" & vbCrLf)

            ts.Write("<script type=""text/javascript"">" & vbCrLf)
            ts.Write("// Создает обработчик события window.onLoad" & vbCrLf)
            ' YMaps.jQuery(function) runs its body when the document is ready, after the whole
            ' script has executed, including the extend call written near the end.
            ts.Write("YMaps.jQuery(function () {" & vbCrLf)
            ts.Write("// Создает экземпляр карты и привязывает его к созданному контейнеру" & vbCrLf)
            ' The "#YMapsID" selector must match the id of the div written into the body.
            ' Otherwise the map has no container.
            ts.Write("var map = new YMaps.Map(YMaps.jQuery(""#YMapsID"")[0]);" & vbCrLf)


            ' The initial center comes from the selected row only when selection is True.
            ' Otherwise data_lon and data_lat stay empty and the default point below is used.
            If selection = True Then

                If source = EVENT_DATA Then

                    ' Uses the row of the first selected cell. With no cell selected, Item(0)
                    ' throws and the Catch shows the message.
                    data_lon = DataGridView_collected_data(3, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value.ToString
                    data_lat = DataGridView_collected_data(4, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value.ToString

                    ' When the event row has no coordinates, the object row with the same name
                    ' (column 1) supplies them from columns 7 and 8. The loop does not stop on a
                    ' match, so the last matching object row wins.
                    If data_lon = "" Or data_lat = "" Then

                        For Each row As DataGridViewRow In DataGridView_objects_data.Rows

                            If row.IsNewRow = False Then
                                If DataGridView_objects_data(1, row.Index).Value.Equals(DataGridView_collected_data(1, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value) Then
                                    data_lon = DataGridView_objects_data(7, row.Index).Value.ToString
                                    data_lat = DataGridView_objects_data(8, row.Index).Value.ToString

                                End If
                            End If

                        Next
                    End If

                End If

                If source = REPORT_DATA Then

                    ' In the report grid, column 8 holds the longitude and column 7 the latitude,
                    ' the reverse of the collected grid's columns 3 and 4.
                    data_lon = DataGridView_report(8, DataGridView_report.SelectedCells.Item(0).RowIndex).Value
                    data_lat = DataGridView_report(7, DataGridView_report.SelectedCells.Item(0).RowIndex).Value

                End If

            End If

            If data_lon = "" Or data_lat = "" Then

                ' Fixed fallback center used when no row coordinates were found. It is written
                ' with the same zoom as the other centers.
                ts.Write("map.setCenter(new YMaps.GeoPoint(" & "30.4291,50.4544 ), " & map_zoom & ", YMaps.MapType.MAP);" & vbCrLf)

            Else

                ' The GeoPoint takes the longitude first. Google_Balun, Google_Circle,
                ' Map_Center, add_Poly and calculateDistance take the latitude first.
                ts.Write("map.setCenter(new YMaps.GeoPoint(" & MapNumber(data_lon) & "," & MapNumber(data_lat) & "), " & map_zoom & ", YMaps.MapType.MAP);" & vbCrLf)

            End If

            ' Adds the map-type, toolbar, zoom, scale and traffic controls, and turns on
            ' mouse-wheel zoom, for every mode.
            ts.Write("map.addControl(new YMaps.TypeControl());" & vbCrLf)
            ts.Write("map.addControl(new YMaps.ToolBar());" & vbCrLf)
            ts.Write("map.addControl(new YMaps.Zoom());" & vbCrLf)
            ts.Write("map.addControl(new YMaps.ScaleLine());" & vbCrLf)
            ts.Write("map.enableScrollZoom();" & vbCrLf)
            ts.Write("var traffic = new YMaps.Traffic.Control();" & vbCrLf)
            ts.Write("map.addControl(traffic);" & vbCrLf)
            ' Clicking the map opens a balloon at the clicked point that shows its coordinates,
            ' with the label in the chosen language.
            ts.Write("var myEventListener = YMaps.Events.observe(map, map.Events.Click, function (map, mEvent) {" & vbCrLf)

            If gui_lang = "UA" Then
                ts.Write("var myHtml = ""Координати: "" + mEvent.getGeoPoint();" & vbCrLf)
            End If

            If gui_lang = "RU" Then
                ts.Write("var myHtml = ""Координаты: "" + mEvent.getGeoPoint();" & vbCrLf)
            End If

            If gui_lang = "EN" Then
                ts.Write("var myHtml = ""Coordinates: "" + mEvent.getGeoPoint();" & vbCrLf)
            End If

            ts.Write("map.openBalloon(mEvent.getGeoPoint(), myHtml);" & vbCrLf)
            ts.Write("}, this);" & vbCrLf)

            ' Twelve style names. Index 1 gives "default#greenPoint" (used for the route start)
            ' and index 11 gives "default#violetPoint" (used for all other markers).
            ts.Write("var styleKeys = [" & vbCrLf)

            ts.Write(" ""default#whitePoint"", ""default#greenPoint"", " & vbCrLf)
            ts.Write(" ""default#redPoint"", ""default#yellowPoint"", " & vbCrLf)
            ts.Write(" ""default#darkbluePoint"", ""default#nightPoint"", " & vbCrLf)
            ts.Write("""default#greyPoint"", ""default#bluePoint"", " & vbCrLf)
            ts.Write("""default#orangePoint"", ""default#darkorangePoint"", " & vbCrLf)
            ts.Write("""default#pinkPoint"", ""default#violetPoint""" & vbCrLf)

            ts.Write("];" & vbCrLf)

            ' Index 0 draws a single marker: from the selected event row, or from the selected
            ' report row.
            If ComboBox_map_info.SelectedIndex = 0 Then

                If source = EVENT_DATA Then

                    Dim sel_row As Integer
                    sel_row = -1

                    ' When selection is False, the first row whose column 0 or column 1 cell is
                    ' selected is used. Setting i to data_len makes Next step past the end, so the
                    ' search stops at that row. If no row qualifies, sel_row stays -1 and nothing
                    ' is drawn.
                    If selection = True Then
                        sel_row = DataGridView_collected_data.SelectedCells.Item(0).RowIndex
                    Else

                        Dim data_len As Integer
                        data_len = DataGridView_collected_data.Rows.Count

                        If data_len > 0 Then

                            Dim i As Integer

                            For i = 1 To data_len

                                If DataGridView_collected_data(0, i - 1).Selected = True Or DataGridView_collected_data(1, i - 1).Selected = True Then
                                    sel_row = i - 1
                                    i = data_len
                                End If

                            Next

                        End If

                    End If

                    If sel_row > -1 Then

                        data_lon = DataGridView_collected_data(3, sel_row).Value.ToString
                        data_lat = DataGridView_collected_data(4, sel_row).Value.ToString

                        event_time = DataGridView_collected_data(0, sel_row).Value.ToString
                        obj_name = DataGridView_collected_data(1, sel_row).Value.ToString
                        event_type = DataGridView_collected_data(2, sel_row).Value.ToString

                        speed = DataGridView_collected_data(5, sel_row).Value.ToString
                        direction = DataGridView_collected_data(6, sel_row).Value.ToString
                        satellites = DataGridView_collected_data(7, sel_row).Value.ToString

                        ' Column 11 is read as the accuracy. It is shown in the full balloon and,
                        ' when it is not empty, drawn as a circle by Google_Circle.
                        accuracy = DataGridView_collected_data(11, sel_row).Value.ToString

                        ' A row without its own coordinates is placed at its object's coordinates.
                        ' It gets the short balloon (time, object, event only) and no accuracy
                        ' circle.
                        If data_lon = "" Or data_lat = "" Then

                            For Each row As DataGridViewRow In DataGridView_objects_data.Rows
                                If row.IsNewRow = False Then
                                    If DataGridView_objects_data(1, row.Index).Value.Equals(obj_name) = True Then
                                        data_lon = DataGridView_objects_data(7, row.Index).Value.ToString
                                        data_lat = DataGridView_objects_data(8, row.Index).Value.ToString
                                    End If
                                End If
                            Next


                            If data_lon = "" Or data_lat = "" Then

                            Else
                                ts.Write("var point=new YMaps.GeoPoint(" & MapNumber(data_lon) & "," & MapNumber(data_lat) & ");" & vbCrLf)
                                ts.Write("var placemark = new YMaps.Placemark(point, {style:styleKeys[11]});" & vbCrLf)

                                If gui_lang = "UA" Then
                                    balloon_content = "Час: " & event_time & "<br>Об'єкт: " & obj_name & "<br>Подія: " & event_type
                                End If

                                If gui_lang = "RU" Then
                                    balloon_content = "Время: " & event_time & "<br>Объект: " & obj_name & "<br>Событие: " & event_type
                                End If

                                If gui_lang = "EN" Then
                                    balloon_content = "Time: " & event_time & "<br>Object: " & obj_name & "<br>Event: " & event_type
                                End If

                                ' The balloon text goes inside a double-quoted script string, so
                                ' BalloonText must escape it first. The trailing space before the
                                ' closing quote ends up in every balloon.
                                ts.Write("placemark.setBalloonContent(""" & BalloonText(balloon_content) & " "") ;" & vbCrLf)
                                ts.Write("map.addOverlay(placemark);" & vbCrLf)
                                ' Google_Balun receives the latitude before the longitude, the raw
                                ' balloon_content (not the BalloonText form) and True, True.
                                ' Single-marker modes pass True, True, route markers pass False,
                                ' True, and multi-marker modes pass False, False.
                                Google_Balun(data_lat, data_lon, obj_name, balloon_content, True, True)

                            End If

                        Else

                            ts.Write("var point=new YMaps.GeoPoint(" & MapNumber(data_lon) & "," & MapNumber(data_lat) & ");" & vbCrLf)
                            ts.Write("var placemark = new YMaps.Placemark(point, {style:styleKeys[11]});" & vbCrLf)

                            If gui_lang = "UA" Then
                                balloon_content = "Час: " & event_time & "<br>Об'єкт: " & obj_name & "<br>Подія: " & event_type & "<br>Швидкість: " & speed & " км/г" & "<br>Напрямок: " & direction & " градусів" & "<br>Кількість супутників: " & satellites & "<br>Точність: " & accuracy & " м"
                            End If

                            If gui_lang = "RU" Then
                                balloon_content = "Время: " & event_time & "<br>Объект: " & obj_name & "<br>Событие: " & event_type & "<br>Скорость: " & speed & " км/ч" & "<br>Направление: " & direction & " градусов" & "<br>Количество спутников: " & satellites & "<br>Точность: " & accuracy & " м"
                            End If

                            If gui_lang = "EN" Then
                                balloon_content = "Time: " & event_time & "<br>Object: " & obj_name & "<br>Event: " & event_type & "<br>Speed: " & speed & " km/h" & "<br>Direction: " & direction & " degree" & "<br>Number of satellites: " & satellites & "<br>Accurancy: " & accuracy & " m"
                            End If

                            ts.Write("placemark.setBalloonContent(""" & BalloonText(balloon_content) & " "") ;" & vbCrLf)
                            ts.Write("map.addOverlay(placemark);" & vbCrLf)
                            Google_Balun(data_lat, data_lon, obj_name, balloon_content, True, True)

                            If Not accuracy.Equals("") Then
                                Google_Circle(data_lat, data_lon, accuracy)
                            End If

                        End If


                    End If

                End If

                If source = REPORT_DATA Then

                    data_lat = DataGridView_report(7, DataGridView_report.SelectedCells.Item(0).RowIndex).Value
                    data_lon = DataGridView_report(8, DataGridView_report.SelectedCells.Item(0).RowIndex).Value

                    obj_name = DataGridView_report(0, DataGridView_report.SelectedCells.Item(0).RowIndex).Value.ToString
                    event_type = DataGridView_report(1, DataGridView_report.SelectedCells.Item(0).RowIndex).Value.ToString
                    event_time = DataGridView_report(2, DataGridView_report.SelectedCells.Item(0).RowIndex).Value.ToString

                    ' For report rows, direction holds column 3 and satellites holds column 4.
                    ' Column 4 is read only when event_type is not "-", and it is labelled as the
                    ' interval in the balloon.
                    direction = DataGridView_report(3, DataGridView_report.SelectedCells.Item(0).RowIndex).Value

                    satellites = ""

                    If Not event_type = "-" Then
                        satellites = DataGridView_report(4, DataGridView_report.SelectedCells.Item(0).RowIndex).Value.ToString
                    End If

                    ' A report row is drawn only when both coordinates are non-empty. Report rows
                    ' have no fallback to the objects grid.
                    If Not (data_lon = "" Or data_lat = "") Then

                        ts.Write("var point=new YMaps.GeoPoint(" & MapNumber(data_lon) & "," & MapNumber(data_lat) & ");" & vbCrLf)
                        ts.Write("var placemark = new YMaps.Placemark(point, {style:styleKeys[11]});" & vbCrLf)

                        If gui_lang = "UA" Then
                            balloon_content = "Об'єкт: " & obj_name & "<br>" & event_type & ": " & event_time & " - " & direction & "<br>Інтервал: " & satellites
                        End If

                        If gui_lang = "RU" Then
                            balloon_content = "Объект: " & obj_name & "<br>" & event_type & ": " & event_time & " - " & direction & "<br>Интервал: " & satellites
                        End If

                        If gui_lang = "EN" Then
                            balloon_content = "Object: " & obj_name & "<br>" & event_type & ": " & event_time & " - " & direction & "<br>Interval: " & satellites
                        End If

                        ts.Write("placemark.setBalloonContent(""" & BalloonText(balloon_content) & " "") ;" & vbCrLf)
                        ts.Write("map.addOverlay(placemark);" & vbCrLf)
                        Google_Balun(data_lat, data_lon, obj_name, balloon_content, True, True)

                    End If

                End If

            End If

            ' The route mode exists only for event data. A report source with index 1 writes no
            ' overlay, only the center and the controls.
            If ComboBox_map_info.SelectedIndex = 1 And source = EVENT_DATA Then

                Dim pt_count, mv_count As Integer
                Dim v_poly As Double

                pt_count = 0
                mv_count = 0
                v_poly = 0

                Dim data_len As Integer

                data_len = DataGridView_collected_data.Rows.Count

                Dim i As Integer

                ' The route object comes from the selected cell's row. Without a selection it is
                ' the object of the first row whose column 0 or 1 cell is selected, or row 0's
                ' object if none is. With an empty grid, obj_name stays empty and no row matches.
                If selection = True Then

                    obj_name = DataGridView_collected_data(1, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value

                Else

                    If data_len > 0 Then

                        obj_name = DataGridView_collected_data(1, 0).Value.ToString

                        For i = 1 To data_len

                            If DataGridView_collected_data(0, i - 1).Selected = True Or DataGridView_collected_data(1, i - 1).Selected = True Then
                                obj_name = DataGridView_collected_data(1, i - 1).Value.ToString
                                i = data_len
                            End If

                        Next


                    End If


                End If

                ' Registers "style#Example" with a 3-pixel stroke. PolylineWithArrows reads that
                ' width through getComputedStyle to size its arrows.
                ts.Write("var style = new YMaps.Style(""default#greenPoint"");" & vbCrLf)
                ts.Write("style.polygonStyle = new YMaps.PolygonStyle();" & vbCrLf)
                ts.Write("style.polygonStyle.fillColor = ""ff0000ff"";" & vbCrLf)
                ts.Write("style.lineStyle = new YMaps.LineStyle();" & vbCrLf)
                ts.Write("style.lineStyle.strokeColor = ""ff0000ff"";" & vbCrLf)
                ts.Write("style.lineStyle.strokeWidth = 3;" & vbCrLf)
                ts.Write("YMaps.Styles.add(""style#Example"", style);" & vbCrLf)
                ' The points written by the loop below fill this array literal, and the line after
                ' the loop closes it.
                ts.Write("var polyline = new PolylineWithArrows([" & vbCrLf)

                ' Rows are walked from last to first, so the polyline's points, and the direction
                ' of its arrows, follow reverse grid order.
                For i = data_len To 1 Step -1

                    If DataGridView_collected_data(1, i - 1).Value = obj_name Then


                        data_lon = DataGridView_collected_data(3, i - 1).Value.ToString
                        data_lat = DataGridView_collected_data(4, i - 1).Value.ToString

                        event_time = DataGridView_collected_data(0, i - 1).Value.ToString

                        speed = DataGridView_collected_data(5, i - 1).Value.ToString

                        ' An empty speed keeps the previous row's v_poly, starting from 0. A row
                        ' without a speed is judged moving or stopped by the last known speed.
                        If Not speed = "" Then
                            v_poly = CDbl(speed)
                        End If

                        If data_lon = "" Or data_lat = "" Then

                        Else

                            ' Each point added to the polyline is also passed to add_Poly,
                            ' latitude first, in the same order.
                            add_Poly(data_lat, data_lon)

                            ' Only the first point is written without a leading comma, which keeps
                            ' the array literal valid. If no row has coordinates, the array is
                            ' empty. The first point also sets the start, which a later moving
                            ' point can replace.
                            If pt_count = 0 Then
                                ts.Write("new YMaps.GeoPoint(" & MapNumber(data_lon) & ", " & MapNumber(data_lat) & ")" & vbCrLf)
                                start_lon = data_lon
                                start_lat = data_lat
                                start_time = event_time
                            Else
                                ts.Write("," & "new YMaps.GeoPoint(" & MapNumber(data_lon) & ", " & MapNumber(data_lat) & ")" & vbCrLf)
                            End If

                            pt_count = 1

                            ' For a threshold of 5 and points A, B, C, D met with speeds 0, 12, 0,
                            ' 15: A sets the start, B replaces it and sets mv_count, C changes
                            ' nothing, and D becomes the finish.
                            If mv_count = 0 Then

                                If v_poly >= SPEED_MIN Then
                                    start_lon = data_lon
                                    start_lat = data_lat
                                    start_time = event_time
                                    mv_count = 1
                                End If

                            Else

                                If v_poly >= SPEED_MIN Then
                                    end_lon = data_lon
                                    end_lat = data_lat

                                    finish_time = event_time

                                End If

                            End If

                            ' Distance is summed only between consecutive moving points. In the A,
                            ' B, C, D example, B only sets prev, and D adds calculateDistance(B,
                            ' D). C is skipped and does not reset prev.
                            If v_poly >= SPEED_MIN Then

                                If prev_lon = "" Or prev_lat = "" Then

                                Else
                                    segment_len = calculateDistance(CDbl(prev_lat), CDbl(prev_lon), CDbl(data_lat), CDbl(data_lon))
                                    total_len = total_len + segment_len

                                End If

                                prev_lon = data_lon
                                prev_lat = data_lat

                            End If

                        End If

                    End If

                Next

                ts.Write("], {style: ""style#Example""});" & vbCrLf)

                ts.Write("map.addOverlay(polyline);" & vbCrLf)

                ' The start marker uses the green style. Because the finish block writes its own
                ' setCenter afterwards, the map opens on the finish whenever a finish exists.
                If start_lon = "" Or start_lat = "" Then
                Else

                    ts.Write("var point=new YMaps.GeoPoint(" & MapNumber(start_lon) & "," & MapNumber(start_lat) & ");" & vbCrLf)
                    ts.Write("var placemark = new YMaps.Placemark(point, {style:styleKeys[1]});" & vbCrLf)

                    If gui_lang = "UA" Then
                        balloon_content = "СТАРТ<br>Час: " & start_time & "<br>Об'єкт: " & obj_name
                    End If

                    If gui_lang = "RU" Then
                        balloon_content = "СТАРТ<br>Время: " & start_time & "<br>Объект: " & obj_name
                    End If

                    If gui_lang = "EN" Then
                        balloon_content = "START<br>Time: " & start_time & "<br>Object: " & obj_name
                    End If

                    ts.Write("placemark.setBalloonContent(""" & BalloonText(balloon_content) & " "") ;" & vbCrLf)
                    ts.Write("map.addOverlay(placemark);" & vbCrLf)

                    ts.Write("map.setCenter(new YMaps.GeoPoint(" & MapNumber(start_lon) & "," & MapNumber(start_lat) & "), " & map_zoom & ", YMaps.MapType.MAP);" & vbCrLf)
                    Google_Balun(start_lat, start_lon, obj_name, balloon_content, False, True)

                End If

                ' A finish exists only after a second moving point has been seen. A route with one
                ' moving point or none gets no finish marker and no length.
                If end_lon = "" Or end_lat = "" Then
                Else

                    ts.Write("var point=new YMaps.GeoPoint(" & MapNumber(end_lon) & "," & MapNumber(end_lat) & ");" & vbCrLf)
                    ts.Write("var placemark = new YMaps.Placemark(point, {style:styleKeys[11]});" & vbCrLf)

                    If gui_lang = "UA" Then
                        ' For example, a total_len of 12345 gives "12.3" with the "0.0" format.
                        balloon_content = "ФІНІШ<br>Час: " & finish_time & "<br>Об'єкт: " & obj_name & "<br>Довжина маршруту: " & Format((total_len / 1000), "0.0") & " км "
                    End If

                    If gui_lang = "RU" Then
                        balloon_content = "ФИНИШ<br>Время: " & finish_time & "<br>Объект: " & obj_name & "<br>Длина маршрута: " & Format((total_len / 1000), "0.0") & " км "
                    End If

                    If gui_lang = "EN" Then
                        balloon_content = "FINISH<br>Time: " & finish_time & "<br>Object: " & obj_name & "<br>Length of the route: " & Format((total_len / 1000), "0.0") & " km "
                    End If

                    ts.Write("placemark.setBalloonContent(""" & BalloonText(balloon_content) & " "") ;" & vbCrLf)
                    ts.Write("map.addOverlay(placemark);" & vbCrLf)

                    ts.Write("map.setCenter(new YMaps.GeoPoint(" & MapNumber(end_lon) & "," & MapNumber(end_lat) & "), " & map_zoom & ", YMaps.MapType.MAP);" & vbCrLf)
                    Google_Balun(end_lat, end_lon, obj_name, balloon_content, False, True)

                End If

            End If

            ' Index 2 marks every row, or only the rows of the object in a selected column-1 cell.
            ' The loop stops once counter exceeds MAX_BAL, so at most MAX_BAL + 1 markers are
            ' written.
            If ComboBox_map_info.SelectedIndex = 2 And source = EVENT_DATA Then

                Dim counter As Integer
                counter = 0
                Dim selected_obj As String

                selected_obj = ""

                Dim data_len As Integer
                data_len = DataGridView_collected_data.Rows.Count

                Dim i As Integer

                If data_len > 0 Then

                    For i = 1 To data_len

                        ' Only a selected object cell (column 1) narrows this mode to one
                        ' object. With none selected, selected_obj stays empty and rows of all
                        ' objects are drawn.
                        If DataGridView_collected_data(1, i - 1).Selected = True Then
                            selected_obj = DataGridView_collected_data(1, i - 1).Value.ToString
                            i = data_len
                        End If

                    Next


                End If

                For i = 1 To data_len

                    obj_name = DataGridView_collected_data(1, i - 1).Value.ToString

                    ' An empty selected_obj matches every row. Otherwise only rows whose object
                    ' name equals it exactly are drawn.
                    If selected_obj.Equals("") Or selected_obj.Equals(obj_name) Then

                        data_lon = DataGridView_collected_data(3, i - 1).Value.ToString
                        data_lat = DataGridView_collected_data(4, i - 1).Value.ToString

                        event_time = DataGridView_collected_data(0, i - 1).Value.ToString

                        event_type = DataGridView_collected_data(2, i - 1).Value.ToString

                        speed = DataGridView_collected_data(5, i - 1).Value.ToString
                        direction = DataGridView_collected_data(6, i - 1).Value.ToString

                        satellites = DataGridView_collected_data(7, i - 1).Value.ToString

                        ' Rows without their own coordinates fall back to the object's
                        ' coordinates. They get the short balloon, and they count toward MAX_BAL
                        ' only when a fallback point was found.
                        If data_lon = "" Or data_lat = "" Then

                            For Each row As DataGridViewRow In DataGridView_objects_data.Rows

                                If row.IsNewRow = False Then
                                    If DataGridView_objects_data(1, row.Index).Value.Equals(obj_name) Then
                                        data_lon = DataGridView_objects_data(7, row.Index).Value.ToString
                                        data_lat = DataGridView_objects_data(8, row.Index).Value.ToString

                                    End If
                                End If

                            Next


                            If data_lon = "" Or data_lat = "" Then

                            Else

                                ts.Write("var point=new YMaps.GeoPoint(" & MapNumber(data_lon) & "," & MapNumber(data_lat) & ");" & vbCrLf)
                                ts.Write("var placemark = new YMaps.Placemark(point, {style:styleKeys[11]});" & vbCrLf)

                                If gui_lang = "UA" Then
                                    balloon_content = "Час: " & event_time & "<br>Об'єкт: " & obj_name & "<br>Подія: " & event_type
                                End If

                                If gui_lang = "RU" Then
                                    balloon_content = "Время: " & event_time & "<br>Объект: " & obj_name & "<br>Событие: " & event_type
                                End If

                                If gui_lang = "EN" Then
                                    balloon_content = "Time: " & event_time & "<br>Object: " & obj_name & "<br>Event: " & event_type
                                End If

                                ts.Write("placemark.setBalloonContent(""" & BalloonText(balloon_content) & " "") ;" & vbCrLf)
                                ts.Write("map.addOverlay(placemark);" & vbCrLf)
                                Google_Balun(data_lat, data_lon, obj_name, balloon_content, False, False)

                                If counter = 0 Then
                                    start_lon = data_lon
                                    start_lat = data_lat

                                Else
                                    end_lon = data_lon
                                    end_lat = data_lat
                                End If

                                counter = counter + 1

                                ' Setting i to data_len makes Next leave the loop after this row.
                                If counter > MAX_BAL Then
                                    i = data_len
                                End If


                            End If

                        Else
                            ts.Write("var point=new YMaps.GeoPoint(" & MapNumber(data_lon) & "," & MapNumber(data_lat) & ");" & vbCrLf)
                            ts.Write("var placemark = new YMaps.Placemark(point, {style:styleKeys[11]});" & vbCrLf)

                            If gui_lang = "UA" Then
                                balloon_content = "Час: " & event_time & "<br>Об'єкт: " & obj_name & "<br>Подія: " & event_type & "<br>Швидкість: " & speed & " км/г" & "<br>Напрямок: " & direction & " градусів" & "<br>Кількість супутників: " & satellites
                            End If

                            If gui_lang = "RU" Then
                                balloon_content = "Время: " & event_time & "<br>Объект: " & obj_name & "<br>Событие: " & event_type & "<br>Скорость: " & speed & " км/ч" & "<br>Направление: " & direction & " градусов" & "<br>Количество спутников: " & satellites
                            End If

                            If gui_lang = "EN" Then
                                balloon_content = "Time: " & event_time & "<br>Object: " & obj_name & "<br>Event: " & event_type & "<br>Speed: " & speed & " km/h" & "<br>Direction: " & direction & " degree" & "<br>Number of satellites: " & satellites
                            End If

                            ts.Write("placemark.setBalloonContent(""" & BalloonText(balloon_content) & " "") ;" & vbCrLf)
                            ts.Write("map.addOverlay(placemark);" & vbCrLf)
                            Google_Balun(data_lat, data_lon, obj_name, balloon_content, False, False)

                            If counter = 0 Then
                                start_lon = data_lon
                                start_lat = data_lat

                            Else
                                end_lon = data_lon
                                end_lat = data_lat
                            End If

                            counter = counter + 1

                            If counter > MAX_BAL Then
                                i = data_len
                            End If

                        End If

                    End If

                Next

                ' Centers on the first drawn row, both in the generated script and through
                ' Map_Center.
                If start_lon = "" Or start_lat = "" Then
                Else

                    ts.Write("map.setCenter(new YMaps.GeoPoint(" & MapNumber(start_lon) & "," & MapNumber(start_lat) & "), " & map_zoom & ", YMaps.MapType.MAP);" & vbCrLf)
                    Map_Center(start_lat, start_lon)

                End If

            End If

            ' Index 3 writes one marker per object row. It uses only objects whose column 4 value
            ' is False, because Not is applied to the cell value, and for each of them only the
            ' first collected row with that name.
            If ComboBox_map_info.SelectedIndex = 3 And source = EVENT_DATA Then

                Dim counter As Integer
                counter = 0
                Dim selected_obj As String

                selected_obj = ""

                Dim data_len As Integer
                data_len = DataGridView_collected_data.Rows.Count

                Dim i As Integer

                For Each row As DataGridViewRow In DataGridView_objects_data.Rows

                    If row.IsNewRow = False Then
                        If Not DataGridView_objects_data(4, row.Index).Value Then

                            selected_obj = DataGridView_objects_data(1, row.Index).Value.ToString

                            ' Scans the collected rows in grid order for the current object. The
                            ' match ends the scan, so the first such row is the only one drawn for
                            ' that object.
                            For i = 1 To data_len

                                obj_name = DataGridView_collected_data(1, i - 1).Value.ToString

                                If selected_obj.Equals(obj_name) Then

                                    data_lon = DataGridView_collected_data(3, i - 1).Value.ToString
                                    data_lat = DataGridView_collected_data(4, i - 1).Value.ToString

                                    event_time = DataGridView_collected_data(0, i - 1).Value.ToString
                                    obj_name = DataGridView_collected_data(1, i - 1).Value.ToString

                                    event_type = DataGridView_collected_data(2, i - 1).Value.ToString

                                    speed = DataGridView_collected_data(5, i - 1).Value.ToString
                                    direction = DataGridView_collected_data(6, i - 1).Value.ToString

                                    satellites = DataGridView_collected_data(7, i - 1).Value.ToString

                                    accuracy = DataGridView_collected_data(11, i - 1).Value.ToString

                                    ' Rows with their own coordinates get the full balloon and,
                                    ' when accuracy is not empty, an accuracy circle.
                                    If Not (data_lon = "" Or data_lat = "") Then

                                        ts.Write("var point=new YMaps.GeoPoint(" & MapNumber(data_lon) & "," & MapNumber(data_lat) & ");" & vbCrLf)
                                        ts.Write("var placemark = new YMaps.Placemark(point, {style:styleKeys[11]});" & vbCrLf)

                                        If gui_lang = "UA" Then
                                            balloon_content = "Час: " & event_time & "<br>Об'єкт: " & obj_name & "<br>Подія: " & event_type & "<br>Швидкість: " & speed & " км/г" & "<br>Напрямок: " & direction & " градусів" & "<br>Кількість супутників: " & satellites & "<br>Точність: " & accuracy & " м"
                                        End If

                                        If gui_lang = "RU" Then
                                            balloon_content = "Время: " & event_time & "<br>Объект: " & obj_name & "<br>Событие: " & event_type & "<br>Скорость: " & speed & " км/ч" & "<br>Направление: " & direction & " градусов" & "<br>Количество спутников: " & satellites & "<br>Точность: " & accuracy & " м"
                                        End If

                                        If gui_lang = "EN" Then
                                            balloon_content = "Time: " & event_time & "<br>Object: " & obj_name & "<br>Event: " & event_type & "<br>Speed: " & speed & " km/h" & "<br>Direction: " & direction & " degree" & "<br>Number of satellites: " & satellites & "<br>Accurancy: " & accuracy & " m"
                                        End If

                                        ts.Write("placemark.setBalloonContent(""" & BalloonText(balloon_content) & " "") ;" & vbCrLf)
                                        ts.Write("map.addOverlay(placemark);" & vbCrLf)
                                        Google_Balun(data_lat, data_lon, obj_name, balloon_content, False, False)

                                        If Not accuracy.Equals("") Then
                                            Google_Circle(data_lat, data_lon, accuracy)
                                        End If

                                        If counter = 0 Then
                                            start_lon = data_lon
                                            start_lat = data_lat

                                        Else
                                            end_lon = data_lon
                                            end_lat = data_lat
                                        End If

                                        counter = counter + 1

                                        If counter > MAX_BAL Then
                                            i = data_len
                                        End If

                                    Else

                                        ' Otherwise the object's coordinates from columns 7 and 8
                                        ' are used, with the short balloon and no circle. An
                                        ' object with no coordinates anywhere is skipped.
                                        For Each row2 As DataGridViewRow In DataGridView_objects_data.Rows
                                            If row2.IsNewRow = False Then
                                                If DataGridView_objects_data(1, row2.Index).Value.Equals(obj_name) Then
                                                    data_lon = DataGridView_objects_data(7, row2.Index).Value.ToString
                                                    data_lat = DataGridView_objects_data(8, row2.Index).Value.ToString
                                                End If
                                            End If

                                        Next


                                        If data_lon = "" Or data_lat = "" Then

                                        Else
                                            ts.Write("var point=new YMaps.GeoPoint(" & MapNumber(data_lon) & "," & MapNumber(data_lat) & ");" & vbCrLf)
                                            ts.Write("var placemark = new YMaps.Placemark(point, {style:styleKeys[11]});" & vbCrLf)

                                            If gui_lang = "UA" Then
                                                balloon_content = "Час: " & event_time & "<br>Об'єкт: " & obj_name & "<br>Подія: " & event_type
                                            End If

                                            If gui_lang = "RU" Then
                                                balloon_content = "Время: " & event_time & "<br>Объект: " & obj_name & "<br>Событие: " & event_type
                                            End If

                                            If gui_lang = "EN" Then
                                                balloon_content = "Time: " & event_time & "<br>Object: " & obj_name & "<br>Event: " & event_type
                                            End If

                                            ts.Write("placemark.setBalloonContent(""" & BalloonText(balloon_content) & " "") ;" & vbCrLf)
                                            ts.Write("map.addOverlay(placemark);" & vbCrLf)
                                            Google_Balun(data_lat, data_lon, obj_name, balloon_content, False, False)

                                            If counter = 0 Then
                                                start_lon = data_lon
                                                start_lat = data_lat

                                            Else
                                                end_lon = data_lon
                                                end_lat = data_lat
                                            End If

                                            counter = counter + 1

                                            If counter > MAX_BAL Then
                                                i = data_len
                                            End If


                                        End If

                                    End If

                                    ' Ends the scan of collected rows after the first match for
                                    ' this object, whether or not a marker was written. The outer
                                    ' For Each then moves to the next object row.
                                    i = data_len

                                End If

                            Next


                        End If


                    End If

                Next

                ' Only the page is centered in this mode. Map_Center is not called here.
                If start_lon = "" Or start_lat = "" Then
                Else

                    ts.Write("map.setCenter(new YMaps.GeoPoint(" & MapNumber(start_lon) & "," & MapNumber(start_lat) & "), " & map_zoom & ", YMaps.MapType.MAP);" & vbCrLf)

                End If

            End If

            ' Report data in index 2 marks only rows whose event_type is one of the two parking
            ' labels. It resets the start so the center is the first such row drawn.
            If ComboBox_map_info.SelectedIndex = 2 And source = REPORT_DATA Then

                Dim counter As Integer
                counter = 0

                Dim report_data_len As Integer

                report_data_len = DataGridView_report.Rows.Count

                start_lon = ""
                start_lat = ""

                Dim i As Integer

                ' Reads rows from the second-to-last down to row 0. With 5 rows, i runs from 4 to
                ' 1, so rows 3, 2, 1 and 0 are read. The last grid row is never read.
                For i = report_data_len - 1 To 1 Step -1

                    data_lat = DataGridView_report(7, i - 1).Value
                    data_lon = DataGridView_report(8, i - 1).Value

                    obj_name = DataGridView_report(0, i - 1).Value
                    event_type = DataGridView_report(1, i - 1).Value
                    event_time = DataGridView_report(2, i - 1).Value
                    direction = DataGridView_report(3, i - 1).Value

                    satellites = ""

                    If Not event_type = "-" Then
                        satellites = DataGridView_report(4, i - 1).Value.ToString
                    End If


                    ' Not applies only to the coordinate test, and And then requires one of the
                    ' two literal event types.
                    If Not (data_lon = "" Or data_lat = "") And (event_type = "Стоянка" Or event_type = "Parking") Then

                        ts.Write("var point=new YMaps.GeoPoint(" & MapNumber(data_lon) & "," & MapNumber(data_lat) & ");" & vbCrLf)
                        ts.Write("var placemark = new YMaps.Placemark(point, {style:styleKeys[11]});" & vbCrLf)

                        If gui_lang = "UA" Then
                            balloon_content = "Об'єкт: " & obj_name & "<br>" & event_type & ": " & event_time & " - " & direction & "<br>Інтервал: " & satellites
                        End If

                        If gui_lang = "RU" Then
                            balloon_content = "Объект: " & obj_name & "<br>" & event_type & ": " & event_time & " - " & direction & "<br>Интервал: " & satellites
                        End If

                        If gui_lang = "EN" Then
                            balloon_content = "Object: " & obj_name & "<br>" & event_type & ": " & event_time & " - " & direction & "<br>Interval: " & satellites
                        End If

                        ts.Write("placemark.setBalloonContent(""" & BalloonText(balloon_content) & " "") ;" & vbCrLf)
                        ts.Write("map.addOverlay(placemark);" & vbCrLf)
                        Google_Balun(data_lat, data_lon, obj_name, balloon_content, False, False)

                        If counter = 0 Then
                            start_lon = data_lon
                            start_lat = data_lat

                        Else
                            end_lon = data_lon
                            end_lat = data_lat
                        End If

                        counter = counter + 1

                        If counter > MAX_BAL Then
                            ' Setting i to 1 makes the downward Next step to 0, which ends the
                            ' loop after this row.
                            i = 1
                        End If

                    End If

                Next

                If start_lon = "" Or start_lat = "" Then
                Else

                    ts.Write("map.setCenter(new YMaps.GeoPoint(" & MapNumber(start_lon) & "," & MapNumber(start_lat) & "), " & map_zoom & ", YMaps.MapType.MAP);" & vbCrLf)
                    Map_Center(start_lat, start_lon)

                End If

            End If


            ' Closes the ready handler opened after the API script.
            ts.Write("}) " & vbCrLf)

            ts.Write("//Реализуйте функцию, производящую наследование без исполнения родительского конструктора." & vbCrLf)
            ' Links child.prototype to parent.prototype through an empty function, so the parent
            ' constructor does not run. The result is stored in ptp.
            ts.Write("function extend (child, parent) {" & vbCrLf)
            ts.Write("var c = function () {};" & vbCrLf)
            ts.Write("c.prototype = parent.prototype;" & vbCrLf)
            ts.Write("c.prototype.constructor = parent;" & vbCrLf)
            ts.Write("return child.prototype = new c();" & vbCrLf)
            ts.Write("};" & vbCrLf)

            ' A polyline that keeps a collection of arrow triangles in sync with itself. It
            ' overrides add, remove and update to add, remove and redraw the arrows along with the
            ' line.
            ts.Write("function PolylineWithArrows (points, options) {" & vbCrLf)
            ts.Write("// Вызывает родительский конструктор" & vbCrLf)
            ts.Write("YMaps.Polyline.call(this, points, options);" & vbCrLf)
            ts.Write("// Группа, в которой содержатся стрелки" & vbCrLf)
            ' The trailing comma continues the var statement across the script comment line, so
            ' "listener;" on the next line declares listener in the same statement.
            ts.Write("var arrows = new YMaps.GeoObjectCollection(this.getComputedStyle())," & vbCrLf)

            ts.Write("// Обработчик событий ломаной" & vbCrLf)
            ts.Write("listener;" & vbCrLf)
            ts.Write("// Вызывается при удалении объекта с карты" & vbCrLf)
            ts.Write("this.onAddToMap = function (map, mapContainer) {" & vbCrLf)
            ts.Write("YMaps.Polyline.prototype.onAddToMap.call(this, map);" & vbCrLf)
            ts.Write("// Перерисовывает стрелки при изменении позиции вершины ломаной" & vbCrLf)
            ts.Write("listener = YMaps.Events.observe(this, this.Events.PositionChange, function () {" & vbCrLf)
            ts.Write("this.updateArrows();" & vbCrLf)
            ts.Write("}, this);" & vbCrLf)
            ts.Write("// Добавляет группу стрелок на карту" & vbCrLf)
            ts.Write("map.addOverlay(arrows);" & vbCrLf)
            ts.Write("// Обновляет стрелки" & vbCrLf)
            ts.Write("this.updateArrows();" & vbCrLf)
            ts.Write("}" & vbCrLf)
            ts.Write("// Вызывается при удалении ломаной с карты" & vbCrLf)
            ts.Write("this.onRemoveFromMap = function () {" & vbCrLf)
            ts.Write("// Удаляет стрелки с карты" & vbCrLf)
            ts.Write("this.getMap().removeOverlay(arrows);" & vbCrLf)
            ts.Write("// Удаляет ломаную с карты" & vbCrLf)
            ts.Write("YMaps.Polyline.prototype.onRemoveFromMap.call(this);" & vbCrLf)
            ts.Write("// Удаляет обработчик событий" & vbCrLf)
            ts.Write("listener.cleanup();" & vbCrLf)
            ts.Write("}" & vbCrLf)


            ts.Write("// Вызывается при обновлении карты" & vbCrLf)
            ts.Write("this.onMapUpdate = function () {" & vbCrLf)
            ts.Write("// Обновляет ломаную на карте" & vbCrLf)
            ts.Write("YMaps.Polyline.prototype.onMapUpdate.call(this);" & vbCrLf)
            ts.Write("// Перерисовывает стрелки" & vbCrLf)
            ts.Write("this.updateArrows();" & vbCrLf)
            ts.Write("}" & vbCrLf)

            ' For each pair of consecutive points in local pixels, a triangle is added near the
            ' segment's middle, pointing along the segment. Segments no longer than arrowWidth get
            ' no arrow: with the 3-pixel stroke of style#Example, arrowWidth is 30 pixels.
            ' Vertices are converted back to coordinates for the polygon.
            ts.Write("this.updateArrows = function () {" & vbCrLf)
            ts.Write("var lineWidth = this.getComputedStyle().lineStyle.strokeWidth," & vbCrLf)
            ts.Write("arrowWidth = lineWidth * 10;" & vbCrLf)
            ts.Write("arrows.removeAll();" & vbCrLf)
            ts.Write("for (var i = 0, prev, current, points = this.getPoints(); i < points.length; i++) {" & vbCrLf)
            ts.Write("current = this.getMap().converter.coordinatesToLocalPixels(points[i]);" & vbCrLf)
            ts.Write("if (prev) {" & vbCrLf)
            ts.Write("var vector = current.diff(prev)," & vbCrLf)
            ts.Write("length = Math.sqrt(vector.getX() * vector.getX() + vector.getY() * vector.getY())," & vbCrLf)
            ts.Write("normal = vector.scale(1 / length);" & vbCrLf)
            ts.Write("if (length > arrowWidth) {" & vbCrLf)
            ts.Write("var middle = current.diff(prev.neg()).neg().scale(1/2);" & vbCrLf)
            ts.Write("offsetMiddle = normal.scale(-arrowWidth / 2)," & vbCrLf)
            ts.Write("arrowPart1 = new YMaps.Point(0 - offsetMiddle.getY(), offsetMiddle.getX()).scale(0.4)," & vbCrLf)
            ts.Write("arrowPart2 = new YMaps.Point(offsetMiddle.getY(), 0 - offsetMiddle.getX()).scale(0.4)," & vbCrLf)
            ts.Write("arrowPoint1 = middle.diff(offsetMiddle).diff(arrowPart1.neg())," & vbCrLf)
            ts.Write("arrowPoint2 = middle.diff(offsetMiddle).diff(arrowPart2.neg());" & vbCrLf)
            ts.Write("arrows.add(new YMaps.Polygon([" & vbCrLf)
            ts.Write("this.getMap().converter.localPixelsToCoordinates(middle)," & vbCrLf)
            ts.Write("this.getMap().converter.localPixelsToCoordinates(arrowPoint1)," & vbCrLf)
            ts.Write("this.getMap().converter.localPixelsToCoordinates(arrowPoint2)" & vbCrLf)
            ts.Write("]));" & vbCrLf)
            ts.Write("}" & vbCrLf)
            ts.Write("}" & vbCrLf)
            ts.Write("prev = current;" & vbCrLf)
            ts.Write("}" & vbCrLf)
            ts.Write("};" & vbCrLf)
            ts.Write("}" & vbCrLf)

            ' Runs while the script loads, before the ready handler creates a PolylineWithArrows,
            ' so the prototype chain is in place when the route mode calls new.
            ts.Write("var ptp = extend(PolylineWithArrows, YMaps.Polyline);" & vbCrLf)
            ts.Write("</script>" & vbCrLf)
            ts.Write("</head>" & vbCrLf)
            ts.Write("<body>" & vbCrLf)
            ' The container takes 96% of the viewport height, and its id is the one the map
            ' constructor looks up.
            ts.Write("<div id=""YMapsID"" style=""margin:auto; width:auto; height:96vh;""></div>" & vbCrLf)
            ts.Write("</body>" & vbCrLf)
            ts.Write("</html>" & vbCrLf)

            ' The page is written for every map type but loaded into WebView21 only for index 1.
            ' Reload forces a refresh even when Source already points to the same file.
            If ComboBox_map_type.SelectedIndex = 1 Then

                f_r_name = fs.GetAbsolutePathName(YANDEX_FILE)
                WebView21.Source = New Uri(f_r_name)

                WebView21.Reload()

            End If


        Catch ex As Exception
            ' Errors are reported and not rethrown. The method still continues to the Close below.
            MsgBox(ex.Message)
        End Try

        ' Runs after both success and failure. Any error from Close, such as ts never having been
        ' opened, is ignored.
        Try
            ts.Close()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Passes a coordinate text through unchanged only if every character is a digit, sign, point,
    ''' comma, e, E or space. Otherwise it returns "NaN", so the script gets a number token instead
    ''' of arbitrary text. Nothing gives an empty string, as does an empty input, since the loop
    ''' then never runs. Only the characters are checked, not the number's form: "50.45" passes,
    ''' while "50.45N" becomes NaN.
    ''' </summary>
    Private Shared Function MapNumber(value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        For Each c As Char In value
            If "0123456789+-.,eE ".IndexOf(c) < 0 Then
                Return "NaN"
            End If
        Next
        Return value
    End Function

    ''' <summary>
    ''' Prepares balloon text for a double-quoted script string. HtmlEncode turns markup, including
    ''' double quotes, into entities, and then the exact lowercase "&amp;lt;br&amp;gt;" form is
    ''' turned back into a line break tag. Backslashes are doubled before CR and LF become \r and
    ''' \n, so the backslashes added for those escapes are not doubled again.
    ''' </summary>
    Private Shared Function BalloonText(content As String) As String
        Dim html As String = System.Net.WebUtility.HtmlEncode(content).Replace("&lt;br&gt;", "<br>")
        Return html.Replace("\", "\\").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

End Class
