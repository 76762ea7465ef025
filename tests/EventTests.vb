''' <summary>
''' Drives the main window's event grid through its filters, colour and text rules and cell clicks,
''' then checks the rows, detail grids and database rows that result. Each test signs in, calls
''' ShowDay to fill the grid, then works the controls and reads the grid back through Rows. A
''' Finally closes the window even when a check fails. The filters are switched on one at a time and
''' reset before the next, so each check sees the day's rows under a single setting.
''' TimeCellShowsSensors and TextCellCreatesWorkOrder also read or write the database through Sql,
''' and the sensor test restores its lookup rows in its own Finally.
''' </summary>
Module EventTests
    ''' <summary>
    ''' Reads one column of every row Rows returns into a new list on each call, so a check made
    ''' after a control change sees the grid as it stands then. Every cell in the column must hold a
    ''' value, since ToString is called on each.
    ''' </summary>
    Private Function Texts(main As Form_main, column As Integer) As List(Of String)
        Return Rows(main.DataGridView_collected_data).Select(Function(r) r.Cells(column).Value.ToString()).ToList()
    End Function

    Sub FiltersChangeTheRows()
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            ShowDay(main)
            ' The first row's header cell carries the row count; seven matches the number of
            ' events of the day that ShowDay brings up.
            Check(main.DataGridView_collected_data.Rows(0).HeaderCell.Value.ToString() = "7", "row count in the first row header")
            main.ComboBox_object_group.SelectedItem = "Trucks"
            ' Texts is called twice and reads the grid again each time; with the Trucks group
            ' chosen, only Car 1's four events remain.
            Check(Texts(main, 1).Count = 4 AndAlso Texts(main, 1).All(Function(n) n = "Car 1"), "group Trucks: " & String.Join(",", Texts(main, 1)))
            ' Index 0 puts the group filter back before the object filter is tried, so the Car 2
            ' check is not also narrowed by group.
            main.ComboBox_object_group.SelectedIndex = 0
            main.ComboBox_object.SelectedItem = "Car 2"
            Check(Texts(main, 1).Count = 3 AndAlso Texts(main, 1).All(Function(n) n = "Car 2"), "object Car 2")
            main.ComboBox_object.SelectedIndex = 0
            main.CheckBox_without_period_event.Checked = True
            ' Column 2 holds the event text; once every text starting with Periodic is dropped,
            ' four rows must be left.
            Check(Texts(main, 2).Count = 4 AndAlso Not Texts(main, 2).Any(Function(t) t.StartsWith("Periodic")), "no periodic events: " & String.Join(",", Texts(main, 2)))
            main.CheckBox_without_period_event.Checked = False
            main.CheckBox_last_event.Checked = True
            ' SequenceEqual makes the order part of the check: two rows remain, Periodic 3 first,
            ' then Notification.
            Check(Texts(main, 2).SequenceEqual({"Periodic 3", "Notification"}), "the last event of each object: " & String.Join(",", Texts(main, 2)))
            main.CheckBox_last_event.Checked = False
            main.CheckBox_without_notification.Checked = True
            ' Six rows remain out of the day's seven, so exactly one row of the day reads
            ' Notification.
            Check(Texts(main, 2).Count = 6 AndAlso Not Texts(main, 2).Contains("Notification"), "without notifications")
            main.CheckBox_without_notification.Checked = False
            main.CheckBox_collected_color_modify.Checked = True
            Dim grid = main.DataGridView_collected_data
            For Each r In Rows(grid)
                Dim alarm = r.Cells(2).Value.ToString() = "Alarm"
                ' Colours are compared through ToArgb, so a named colour and a colour with the
                ' same ARGB value count as equal. Comparing the two booleans also fails a
                ' non-Alarm cell that is painted red.
                Check((r.Cells(2).Style.BackColor.ToArgb() = Color.Red.ToArgb()) = alarm, "the colour rule marks only Alarm")
                If r.Cells(1).Value.ToString() = "Car 1" Then Check(r.Cells(1).Style.BackColor.ToArgb() = Color.Lime.ToArgb(), "the object's colour")
            Next
            main.CheckBox_collected_color_modify.Checked = False
            main.CheckBox_collected_text_modify.Checked = True
            ' Object and text are joined as Name:Text so one Contains tests both cells. Car 1's
            ' Alarm staying unchanged shows that the text rule applies only to Car 2.
            Dim texts2 = Rows(grid).Select(Function(r) r.Cells(1).Value.ToString() & ":" & r.Cells(2).Value.ToString()).ToList()
            Check(texts2.Contains("Car 2:Alarm checked") AndAlso texts2.Contains("Car 1:Alarm"), "the text rule replaces Car 2's Alarm: " & String.Join(",", texts2))
            main.CheckBox_collected_text_modify.Checked = False
        Finally
            main.Close()
        End Try
    End Sub

    Sub TimeCellShowsSensors()
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            ShowDay(main)
            Dim grid = main.DataGridView_collected_data
            ' Clicks column 0 of Car 1's Alarm row, which fills the event detail grid with that
            ' event's sensors.
            ClickCell(grid, 0, Rows(grid).First(Function(r) r.Cells(1).Value.ToString() = "Car 1" AndAlso r.Cells(2).Value.ToString() = "Alarm").Index)
            Dim detail = main.DataGridView_event_detals
            ' Keys are sensor names; ToDictionary throws if two detail rows share a name.
            Dim values = Rows(detail).ToDictionary(Function(r) r.Cells(0).Value.ToString(), Function(r) r)
            Check(values.Keys.SequenceEqual({"Zone 1", "Battery", "Temperature", "Power"}), "the event's sensors: " & String.Join(",", values.Keys))
            ' Here Color values are compared with =, which also compares whether a colour is
            ' named. The cell must hold Color.Red itself, not just an equal ARGB value.
            Check(values("Zone 1").Cells(1).Value.ToString() = "ALARM" AndAlso values("Zone 1").Cells(1).Style.BackColor = Color.Red, "ALARM in red")
            Check(values("Battery").Cells(1).Value.ToString() = "LOW" AndAlso values("Battery").Cells(1).Style.BackColor = Color.Yellow, "LOW in yellow")
            Check(values("Power").Cells(1).Value.ToString() = "ON" AndAlso values("Power").Cells(1).Style.BackColor = Color.LightGreen, "ON in green")
            ' Temperature shows its raw reading 23 here; the HOT row inserted below for sensor 3
            ' and value 23 replaces it with a text.
            Check(values("Temperature").Cells(1).Value.ToString() = "23", "a value without text")
            ' ON inside another word keeps the alarm red; a text past the lookup table's 500th row
            ' is found.
            Sql("UPDATE sensors_details_en SET text='ZONE ALARM' WHERE text='ALARM'")
            ' seq_1_to_500 yields 500 numbered filler rows under sensor 99, so the HOT row
            ' inserted next lies beyond the table's first 500 rows.
            Sql("INSERT INTO sensors_details_en (sensor_id, data_value, text) SELECT 99, seq, 'filler' FROM seq_1_to_500")
            Sql("INSERT INTO sensors_details_en (sensor_id, data_value, text) VALUES (3, 23, 'HOT')")
            Try
                ' Clicking the same row again makes the detail grid read the changed lookup table.
                ClickCell(grid, 0, grid.CurrentCell.RowIndex)
                values = Rows(detail).ToDictionary(Function(r) r.Cells(0).Value.ToString(), Function(r) r)
                Check(values("Zone 1").Cells(1).Value.ToString() = "ZONE ALARM" AndAlso values("Zone 1").Cells(1).Style.BackColor = Color.Red, "ZONE ALARM in red")
                Check(values("Temperature").Cells(1).Value.ToString() = "HOT", "the text of a lookup row past the 500th")
            Finally
                Sql("UPDATE sensors_details_en SET text='ALARM' WHERE text='ZONE ALARM'")
                Sql("DELETE FROM sensors_details_en WHERE sensor_id=99 OR text='HOT'")
            End Try
        Finally
            main.Close()
        End Try
    End Sub

    Sub ObjectCellShowsFields()
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            ShowDay(main)
            Dim grid = main.DataGridView_collected_data
            ' Column 1 is the object cell; clicking it fills the object detail grid with label and
            ' value pairs.
            ClickCell(grid, 1, Rows(grid).First(Function(r) r.Cells(1).Value.ToString() = "Car 1").Index)
            Dim fields = Rows(main.DataGridView_object_detail).ToDictionary(Function(r) r.Cells(0).Value.ToString(), Function(r) r.Cells(1).Value.ToString())
            ' The grid must be visible and show the seeded Description, Device ID and Contacts
            ' values.
            Check(main.DataGridView_object_detail.Visible AndAlso fields("Description") = "Truck" AndAlso fields("Device ID") = "D001" AndAlso fields("Contacts") = "Ivan", "the object's fields")
        Finally
            main.Close()
        End Try
    End Sub

    Sub TextCellCreatesWorkOrder()
        ' Both counts are taken before any sign-in, so the later checks compare against the state
        ' before any click.
        Dim before = CInt(Sql("SELECT count(*) FROM patrols WHERE object_name='Car 2'"))
        Dim all = CInt(Sql("SELECT count(*) FROM patrols"))
        Dim main = SignIn("demo", "demo", "operator", "op")
        Try
            ShowDay(main)
            ' The operator lacks the work-order right, so clicking row 0's text cell must leave
            ' Messages empty and add no patrols row.
            ClickCell(main.DataGridView_collected_data, 2, 0)
            Check(Messages.Count = 0 AndAlso CInt(Sql("SELECT count(*) FROM patrols")) = all, "no prompt without the work-order right")
        Finally
            main.Close()
        End Try
        main = SignIn("demo", "demo", "admin", "admin")
        Try
            ShowDay(main)
            ' Moves the end of the range to an hour from now and refreshes, so the grid holds
            ' events up to the present.
            main.DateTimePicker_to.Value = Now.AddHours(1)
            main.Button_refresh.PerformClick()
            Dim grid = main.DataGridView_collected_data
            ClickCell(grid, 2, Rows(grid).First(Function(r) r.Cells(1).Value.ToString() = "Car 2" AndAlso r.Cells(2).Value.ToString() = "Alarm").Index)
            Check(Messages.Any(Function(m) m.Contains("Create ""Order"" for ""Car 2""")), "the prompt")
            ' The new row must carry the object, Alarm as its open note, the signed-in user and
            ' account 1, and raise Car 2's count by exactly one.
            Check(CInt(Sql("SELECT count(*) FROM patrols WHERE object_name='Car 2' AND open_notes='Alarm' AND open_user='admin' AND account_id=1")) = before + 1, "a patrols row")
            ' After the prompt, the window must be on tab 2, and the work-order grid must list Car
            ' 2.
            Check(main.TabControl1.SelectedIndex = 2 AndAlso Rows(main.DataGridView_nariad_data).Any(Function(r) r.Cells(1).Value.ToString() = "Car 2"), "listed in the work-order tab")
        Finally
            main.Close()
        End Try
    End Sub
End Module
