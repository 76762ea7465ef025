''' <summary>
''' Drives the edit-and-save tabs of the main form as a user would, then checks the database
''' afterwards. Each test signs in and selects a tab. It changes cells through EditCell and clicks
''' that tab's save button, then reads the stored row back with Sql and the shown messages from
''' Messages. Some saves are refused on purpose, by writing nulls or over-long text, and must report
''' the database's own error text exactly once each. The tests share one database, so
''' NotificationIsAdded deletes the event rows it inserts, and every test closes its form in
''' Finally.
''' </summary>
Module EditTests
    ''' <summary>Edits a cell as a user would: selects it, sets its value; the save commits it.</summary>
    Sub EditCell(grid As DataGridView, column As Integer, row As Integer, value As Object)
        ' The cell becomes current before its value changes, the order a user's click and typing
        ' give. The value is written straight into the cell, and only the save button's click is
        ' expected to store it.
        grid.CurrentCell = grid(column, row)
        grid(column, row).Value = value
    End Sub

    Sub ObjectsAreSaved()
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            main.TabControl1.SelectedIndex = 1
            Dim grid = main.DataGridView_objects_data
            ' The top row of the freshly loaded grid.
            Dim car = 0
            EditCell(grid, 5, car, "Taras")
            Check(main.Button_object_save.BackColor = main.color_attention, "the edit marks the save button")
            ClickCell(grid, 9, car)
            ' Black's ARGB value is FF000000 in hex, so this is the colour text the database row
            ' is checked for below.
            Check(grid(9, car).Value.ToString() = Color.Black.ToArgb().ToString("X"), "the colour picker stores the colour: " & grid(9, car).Value.ToString())
            main.Button_object_save.PerformClick()
            Check(Messages.Contains("Changes saved"), "saved")
            Check(Sql("SELECT concat(contacts, ' ', color) FROM objects WHERE name='Car 1'").ToString() = "Taras FF000000", "the row in the database")
            Check(main.Button_object_save.BackColor = main.button_color, "the save button is back to normal")
            ' A save the database refuses says why, and the edit stays marked.
            Messages.Clear()
            ' Nulling the name in the top row makes the database refuse the save. Exactly one
            ' message with its text is expected, and the button keeps the attention colour.
            EditCell(grid, 1, 0, DBNull.Value)
            main.Button_object_save.PerformClick()
            Check(Messages.SequenceEqual({"Column 'name' cannot be null"}) AndAlso main.Button_object_save.BackColor = main.color_attention, "refused: " & String.Join(",", Messages))
        Finally
            main.Close()
        End Try
    End Sub

    Sub WorkOrderIsClosedOnce()
        ' An open order of account 1, whose notes identify it in the grid and in the database
        ' queries below.
        Sql("INSERT INTO patrols (open_time, object_name, open_notes, open_user, account_id) VALUES ('2026-12-01 10:00:00', 'Car 1', 'to close', 'admin', 1)")
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            ' Refresh pressed on the Orders tab.
            main.TabControl1.SelectedIndex = 2
            ShowDay(main)
            Dim grid = main.DataGridView_nariad_data
            ' The newest order is the top row of the freshly loaded grid.
            Dim order = 0
            Check(grid(2, order).Value.ToString() = "to close", "the newest order on top")
            EditCell(grid, 3, order, True)
            ' Ticking the closed box stamps the close user and a Date close time into the row
            ' before any save.
            Check(grid(7, order).Value.ToString() = "admin" AndAlso TypeOf grid(4, order).Value Is Date, "close time and user stamped")
            main.Button_nariad_save.PerformClick()
            ' The concatenation reads is_closed 1, close_user admin, and 1 for a close time that
            ' is not NULL.
            Check(Sql("SELECT concat(is_closed, close_user, close_time IS NOT NULL) FROM patrols WHERE open_notes='to close'").ToString() = "1admin1", "closed in the database")
            Messages.Clear()
            ' The row is found again by its notes. The 300-character note is longer than
            ' close_notes allows, so the save is refused with that single message.
            EditCell(grid, 5, RowOf(grid, 2, "to close"), New String("x"c, 300))
            main.Button_nariad_save.PerformClick()
            Check(Messages.SequenceEqual({"Data too long for column 'close_notes' at row 1"}), "a note too long: " & String.Join(",", Messages))
        Finally
            main.Close()
        End Try
    End Sub

    Sub NotificationIsAdded()
        Dim before = CInt(Sql("SELECT count(*) FROM notification"))
        ' A newer event of the same device code in another account gives no sources.
        Sql("INSERT INTO events (event_id, insert_date, device_code, event_code, account_id) VALUES (100, '2026-12-01 09:40:00', 'D001', 1, 3)")
        Sql("INSERT INTO events_details (event_id, sensor_id, data_value, insert_date) VALUES (100, 2, 1, '2026-12-01 09:40:00')")
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            ShowDay(main)
            main.TabControl1.SelectedIndex = 4
            main.ComboBox_notification_object.SelectedItem = "Car 1"
            Dim sources = main.ComboBox_notification_sensor.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToList()
            ' The expected list is the placeholder, the two entries named by text, then Zone 1 and
            ' Temperature; the order is part of the check.
            Check(sources.SequenceEqual({"Select the source warning", "Connection control, minutes", "Events based on text filter", "Zone 1", "Temperature"}), "sources: " & String.Join(",", sources))
            main.ComboBox_notification_sensor.SelectedItem = "Temperature"
            main.Button_add_notification.PerformClick()
            ' The concatenation reads name Car 1, device code D001, sensor Temperature and sensor
            ' id 3.
            Check(Sql("SELECT concat(name, device_code, sensor, sensor_id) FROM notification ORDER BY id DESC LIMIT 1").ToString() = "Car 1D001Temperature3", "the rule inserted")
            ' The grid must grow by exactly the one inserted rule, counted against the table size
            ' read before signing in.
            Check(Rows(main.DataGridView_notification).Count = before + 1, "listed")
            EditCell(main.DataGridView_notification, 2, 0, "30")
            main.Button_notification_save.PerformClick()
            Check(Sql("SELECT target_value FROM notification ORDER BY id DESC LIMIT 1").ToString() = "30", "the edit saved")
            Messages.Clear()
            ' Each address has 20 characters, so 15 of them joined with 14 commas make 314
            ' characters, more than the email column takes.
            EditCell(main.DataGridView_notification, 8, 0, String.Join(",", Enumerable.Repeat("someone@mail.example", 15)))
            main.Button_notification_save.PerformClick()
            Check(Messages.SequenceEqual({"Data too long for column 'email' at row 1"}), "too many addresses: " & String.Join(",", Messages))
        Finally
            ' These deletes run even when a check fails, removing the event rows this test
            ' inserted.
            Sql("DELETE FROM events_details WHERE event_id=100")
            Sql("DELETE FROM events WHERE event_id=100")
            main.Close()
        End Try
    End Sub

    Sub AdminSavesUsersColoursAndTexts()
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            main.TabControl1.SelectedIndex = 6
            Dim users = main.DataGridView_admin
            Check(Rows(users).First(Function(r) r.Cells(0).Value.ToString() = "admin").DefaultCellStyle.BackColor = Color.Yellow, "admin rows marked")
            ' Column 6 of the operator's row holds the export right, as the query after the save
            ' shows.
            EditCell(users, 6, RowOf(users, 0, "operator"), True)
            main.Button_admin_save.PerformClick()
            Check(CBool(Sql("SELECT export FROM users WHERE user='operator'")), "the user's right saved")
            main.TabControl1.SelectedIndex = 7
            EditCell(main.DataGridView_text_color, 1, 0, "Armed")
            main.Button_color_save.PerformClick()
            Check(Sql("SELECT text FROM event_text_color WHERE account_id=1").ToString() = "Armed", "the colour rule saved")
            ' Sets the rule text back to Alarm; this save is not checked.
            EditCell(main.DataGridView_text_color, 1, 0, "Alarm")
            main.Button_color_save.PerformClick()
            main.TabControl1.SelectedIndex = 8
            EditCell(main.DataGridView_autoreplace, 2, 0, "Seen")
            main.Button_autoreplace_save.PerformClick()
            Check(Sql("SELECT autoreplace FROM event_text_replace WHERE account_id=1").ToString() = "Seen", "the text rule saved")
            ' Saves the database refuses say why.
            Messages.Clear()
            EditCell(main.DataGridView_autoreplace, 1, 0, DBNull.Value)
            main.Button_autoreplace_save.PerformClick()
            main.TabControl1.SelectedIndex = 7
            EditCell(main.DataGridView_text_color, 1, 0, DBNull.Value)
            main.Button_color_save.PerformClick()
            main.TabControl1.SelectedIndex = 6
            EditCell(users, 0, RowOf(users, 0, "operator"), DBNull.Value)
            main.Button_admin_save.PerformClick()
            ' Three refused saves on three tabs must give exactly one message each, in the order
            ' the saves were made.
            Check(Messages.SequenceEqual({"Column 'text' cannot be null", "Column 'text' cannot be null", "Column 'user' cannot be null"}), "refused: " & String.Join(",", Messages))
        Finally
            main.Close()
        End Try
    End Sub

    Sub RightsLimitTheSaves()
        Dim main = SignIn("demo", "demo", "operator", "op")
        Try
            main.TabControl1.SelectedIndex = 6
            Check(Not main.Button_admin_save.Visible AndAlso Not main.DataGridView_admin.Visible, "no users for a non-admin")
            main.TabControl1.SelectedIndex = 7
            Check(Not main.Button_color_save.Visible, "no colour save")
            main.TabControl1.SelectedIndex = 4
            Check(Not main.Button_notification_save.Visible AndAlso Not main.Button_add_notification.Visible, "no notification save")
            ' A non-admin's object edit is stamped with the user and saved.
            main.TabControl1.SelectedIndex = 1
            Dim grid = main.DataGridView_objects_data
            ' With a single row, row 0 is the object whose notes are checked below, Car 1.
            Check(Rows(grid).Count = 1, "only the user's own object")
            EditCell(grid, 6, 0, "seen by operator")
            main.Button_object_save.PerformClick()
            Check(Sql("SELECT concat(notes, '/', user) FROM objects WHERE name='Car 1'").ToString() = "seen by operator/operator", "stamped and saved")
        Finally
            main.Close()
        End Try
    End Sub
End Module
