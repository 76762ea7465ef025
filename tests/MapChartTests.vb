Imports System.Reflection

Module MapChartTests
    ''' <summary>Clicks a cell as a user would: selects it and raises the grid's CellClick.</summary>
    Sub ClickCell(grid As DataGridView, column As Integer, row As Integer)
        ' CurrentCell is set first, so handlers that read the current cell see the clicked one.
        grid.CurrentCell = grid(column, row)
        ' OnCellClick is protected, so it is reached through reflection; invoking it raises
        ' CellClick for the given column and row.
        GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, {New DataGridViewCellEventArgs(column, row)})
    End Sub

    Function RowOf(grid As DataGridView, column As Integer, value As String) As Integer
        ' Index of the first row whose cell in the column reads value; First throws if there is
        ' none.
        Return Rows(grid).First(Function(r) r.Cells(column).Value.ToString() = value).Index
    End Function

    ''' <summary>What the WebView2 stand-in was sent while the action ran.</summary>
    Function Sent(action As Action) As String
        ' Console output is redirected into a StringWriter while the action runs and restored in
        ' Finally even if the action throws, so only what the action wrote is returned.
        Dim out = Console.Out, capture As New StringWriter()
        Console.SetOut(capture)
        Try
            action()
        Finally
            Console.SetOut(out)
        End Try
        Return capture.ToString()
    End Function

    Sub MapShowsTheEvent()
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            ' The template file on disk must already hold the addMarker function that the marker
            ' call uses.
            Check(File.ReadAllText("google_API_3_template.htm").Contains("function addMarker(lat,lon, title, info)"), "google_map_template writes the page")
            ShowDay(main)
            Dim grid = main.DataGridView_collected_data
            Dim alarm = Rows(grid).First(Function(r) r.Cells(2).Value.ToString() = "Alarm" AndAlso r.Cells(1).Value.ToString() = "Car 1").Index
            ' With the first map type, the click sends a script call, which is read from the
            ' captured output; addMarker takes latitude first, then longitude.
            Dim google = Sent(Sub() ClickCell(grid, 0, alarm))
            Check(google.Contains("WebView2 script: addMarker(50.41, 30.52, ""Car 1"""), "Google marker: " & google)
            ' Index 1 switches to the map type that writes a page file instead. Its GeoPoint takes
            ' longitude first, then latitude.
            main.ComboBox_map_type.SelectedIndex = 1
            Dim yandex = Sent(Sub() ClickCell(grid, 0, alarm))
            Dim page = File.ReadAllText("yandex_API_1_1.html")
            Check(page.Contains("new YMaps.GeoPoint(30.52,50.41)") AndAlso page.Contains("Object: Car 1"), "Yandex placemark")
            Check(main.WebView21.Source.LocalPath = Path.GetFullPath("yandex_API_1_1.html"), "the map shows the page")
            ' Route: the events of the object from start to finish.
            main.ComboBox_map_info.SelectedIndex = 1
            ' With info index 1 a route is drawn, so the rewritten page must contain START and
            ' FINISH.
            ClickCell(grid, 0, alarm)
            page = File.ReadAllText("yandex_API_1_1.html")
            Check(page.Contains("START") AndAlso page.Contains("FINISH"), "route with start and finish")
        Finally
            main.Close()
        End Try
    End Sub

    Sub ChartWindowShowsTheSensor()
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            ShowDay(main)
            main.TabControl1.SelectedIndex = 3
            ' Report type 2 for one object and one sensor yields one row; clicking it opens the
            ' chart window.
            main.ComboBox_report_type.SelectedIndex = 2
            main.ComboBox_report_object_list.SelectedItem = "Car 1"
            main.ComboBox_report_sensor.SelectedItem = "Temperature"
            main.Button_do_report.PerformClick()
            Dim report = main.DataGridView_report
            Check(Rows(report).Count = 1, "one sensor row")
            ClickCell(report, 0, 0)
            Dim chart = Forms.Form_sensor_detals
            Check(chart.Visible AndAlso chart.Text = "Graph", "the chart window opens with the English caption")
            Dim points = chart.Chart1.PointsOf(chart.Chart1.Series("Temperature"))
            ' The Y values are compared as Single and in time order, so the series must hold
            ' exactly these four readings.
            Check(points.Select(Function(p) p.Y).SequenceEqual({9.5F, 21.5F, 23.0F, 22.0F}), "values over time: " & String.Join(",", points.Select(Function(p) p.Y)))
            Check(Rows(chart.DataGridView_sensor_detals).Count = 4, "hidden grid rows")
            ' Old Graph_* files are deleted first, so the one file found after saving is the new
            ' image.
            For Each old In Directory.GetFiles(Application.StartupPath, "Graph_*")
                File.Delete(old)
            Next
            chart.Button_save_object.PerformClick()
            Dim saved = Directory.GetFiles(Application.StartupPath, "Graph_*")
            Check(saved.Length = 1, "one image saved")
            Using png = Image.FromFile(saved(0))
                Check(png.RawFormat.Equals(Imaging.ImageFormat.Png) AndAlso png.Width = chart.Chart1.Width, "a PNG of the chart")
            End Using
            chart.Width = 900
            ' At a window width of 900 the chart is 860 wide, so it must stay 40 narrower than the
            ' window.
            Check(chart.Chart1.Width = 860, "the chart follows the window width")
            chart.Close()
        Finally
            main.Close()
        End Try
    End Sub
End Module
