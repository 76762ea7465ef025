''' <summary>
''' Exercises the report tab of the main window, signed in as the demo account's admin. Report sets
''' a one-day period in December 2026, opens tab 3, chooses the report type and object, presses the
''' report button and returns the grid's rows as cell texts. Each test checks those rows and the
''' message boxes collected by Program, then closes the window in Finally, so a failed check still
''' leaves the next test a fresh default Form_main.
''' </summary>
Module ReportTests
    Public Function Report(main As Form_main, type As Integer, day As Integer, objectName As String) As List(Of String())
        main.DateTimePicker_from.Value = New Date(2026, 12, day)
        main.DateTimePicker_to.Value = New Date(2026, 12, day, 23, 59, 59)
        main.TabControl1.SelectedIndex = 3
        main.ComboBox_report_type.SelectedIndex = type
        main.ComboBox_report_object_list.SelectedItem = objectName
        main.Button_do_report.PerformClick()
        ' New rows are skipped by Rows; empty cells become "" so rows can be compared with
        ' SequenceEqual.
        Return Rows(main.DataGridView_report).Select(Function(r) r.Cells.Cast(Of DataGridViewCell).Select(Function(c) If(c.Value, "").ToString()).ToArray()).ToList()
    End Function

    Sub MileageBySpeedBand()
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            ' Type 0 is the mileage report; it gives one row per object, in name order.
            Dim rows = Report(main, 0, 2, "All objects")
            Check(rows.Select(Function(r) r(0)).SequenceEqual({"Car 1", "Car 2", "Tracker"}), "one row per object")
            Check(rows(0)(1) = "data not available", "an object without events")
            ' 0.06 degree in all, slow rows and rows without coordinates left out.
            Check(rows(2).Skip(1).Take(7).SequenceEqual({"12/02/2026 10:00:00", "12/02/2026 10:08:00", "6.7", "2.2", "1.1", "2.2", "1.1"}), "Tracker: " & String.Join(" | ", rows(2)))
        Finally
            main.Close()
        End Try
    End Sub

    Sub ParkingAndMotion()
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            ' Type 1 is the parking and motion report; only the first nine cells of each row are
            ' compared.
            Dim rows = Report(main, 1, 3, "Tracker")
            Dim summary = rows.Select(Function(r) String.Join(" | ", r.Take(9))).ToList()
            ' A burst of 8 s at speed ends no parking; 20 s do, at the first fast reading. A stop
            ' of 60 s ends no motion; 180 s do, at the first slow reading.
            Check(summary.SequenceEqual({
                "Tracker | Parking | 12/03/2026 10:00:00 | 12/03/2026 10:05:00 | 00:05:00 |  |  | 0 | 0",
                "Tracker | Motion | 12/03/2026 10:05:00 | 12/03/2026 10:08:00 | 00:03:00 | 2.2 |  |  | ",
                "Tracker | Parking | 12/03/2026 10:08:00 | 12/03/2026 10:12:00 | 00:04:00 |  |  | 0 | 0.05"}), "intervals:" & vbLf & String.Join(vbLf, summary))
            main.ComboBox_map_type.SelectedIndex = 1
            ' The check below reads the page file that clicking the first parking row with map
            ' type 1 is expected to write.
            ClickCell(main.DataGridView_report, 0, 2)
            Check(File.ReadAllText("yandex_API_1_1.html").Contains("new YMaps.GeoPoint(0.05,0)"), "the parking place on the map")
            ' A report the database fails says why.
            Messages.Clear()
            ' Killing the server session makes the next Report fail inside the program, which must
            ' show exactly one message.
            DropConnection(main)
            Report(main, 1, 3, "Tracker")
            Check(Messages.Count = 1, "the lost connection is told: " & String.Join(",", Messages))
        Finally
            main.Close()
        End Try
    End Sub

    Sub SensorReportNeedsObjectAndSensor()
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            ' Type 2 is the sensor report, which with "All objects" must refuse with a message
            ' instead of rows.
            Dim rows = Report(main, 2, 1, "All objects")
            Check(Messages.Contains("Select one object!"), "no object chosen")
            main.ComboBox_report_object_list.SelectedItem = "Car 1"
            Dim sensors = main.ComboBox_report_sensor.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToList()
            Check(sensors.SequenceEqual({"Select the sensor", "Zone 1", "Temperature"}), "the sensors of the object's newest event: " & String.Join(",", sensors))
            main.Button_do_report.PerformClick()
            Check(Messages.Contains("Select one sensor!"), "no sensor chosen")
            main.ComboBox_report_sensor.SelectedItem = "Temperature"
            ' The expected row gives the sensor, then its minimum, average and maximum.
            rows = Report(main, 2, 1, "Car 1")
            Check(rows.Count = 1 AndAlso rows(0).Take(4).SequenceEqual({"Temperature", "9.5", "19", "23"}), "min, average, max: " & String.Join(" | ", rows(0)))
        Finally
            main.Close()
        End Try
    End Sub
End Module
