Imports MySql.Data.MySqlClient
Imports System.Environment
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports Newtonsoft.Json

Partial Public Class Form_main
    Inherits System.Windows.Forms.Form

#Region "System_storage"
#End Region

    ''' <summary>
    ''' Acts on the column of the first selected cell, not the clicked cell from e. Column 0 loads
    ''' the event's sensor readings, column 1 shows the object's stored fields, and column 2 offers
    ''' to create an order when the user profile allows it. Nothing happens when the grid has no
    ''' rows, and any error is shown in a message box.
    ''' </summary>
    Private Sub DataGridView_collected_data_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView_collected_data.CellClick
        Dim sql_query As String
        Dim sql_query_addon As String
        Dim object_column As String
        Try
            If DataGridView_collected_data.Rows.Count > 0 Then
                'This action for "event_local_id" "event_atm_id" "event_name" "device_code" "device_phone" "object_name"
                If DataGridView_collected_data.SelectedCells.Item(0).ColumnIndex = 0 Then
                    ' Label_detail and Label_object are filled the same way in both display
                    ' branches. Label_object shows the time, object and event from columns 0 to 2
                    ' of the selected row.
                    If gui_lang = "UA" Then : Label_detail.Text = "СЕНСОРІВ" : End If
                    If gui_lang = "RU" Then : Label_detail.Text = "СЕНСОРОВ" : End If
                    If gui_lang = "EN" Then : Label_detail.Text = "OF SENSORS" : End If
                    If gui_lang = "UA" Then
                        Label_object.Text = "Час: " & DataGridView_collected_data(0, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value & NewLine &
                            "Об'єкт: " & DataGridView_collected_data(1, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value & NewLine &
                            "Подія: " & DataGridView_collected_data(2, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value
                    End If
                    If gui_lang = "RU" Then
                        Label_object.Text = "Время: " & DataGridView_collected_data(0, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value & NewLine &
                            "Объект: " & DataGridView_collected_data(1, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value & NewLine &
                            "Событие: " & DataGridView_collected_data(2, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value
                    End If
                    If gui_lang = "EN" Then
                        Label_object.Text = "Time: " & DataGridView_collected_data(0, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value & NewLine &
                            "Object: " & DataGridView_collected_data(1, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value & NewLine &
                            "Event: " & DataGridView_collected_data(2, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value
                    End If
                    Dim _table As New DataTable
                    sql_query_addon = ""
                    ' The three queries differ only in the sensor-name and sensor-detail tables
                    ' for the language. The inner select takes at most 500 detail rows of this
                    ' event within the from_date to to_date range, joined to their sensor names.
                    ' The left join then replaces a raw data_value with its text where a matching
                    ' sensor and value entry exists; otherwise the raw value is kept.
                    If gui_lang = "UA" Then
                        sql_query_addon = "select  r.sensor, (CASE WHEN d.text is NULL THEN r.data_value ELSE d.text END) as value " &
                                            "from (SELECT  s.sensor, e.data_value, e.sensor_id, e.id FROM events_details e, sensors_ua s " &
                                            "where (e.insert_date >= @from_date) and (e.insert_date <= @to_date) and (e.event_id=@event_id) and (e.sensor_id=s.sensor_id)  order by e.id limit 500) r " &
                                            " left join (select  text, sensor_id, data_value from sensors_details_ua) d ON (r.sensor_id=d.sensor_id and r.data_value=d.data_value) order by r.id limit 500"
                    End If
                    If gui_lang = "RU" Then
                        sql_query_addon = "select  r.sensor, (CASE WHEN d.text is NULL THEN r.data_value ELSE d.text END) as value " &
                                            "from (SELECT  s.sensor, e.data_value, e.sensor_id, e.id FROM events_details e, sensors s " &
                                            "where (e.insert_date >= @from_date) and (e.insert_date <= @to_date) and (e.event_id=@event_id) and (e.sensor_id=s.sensor_id)  order by e.id limit 500) r " &
                                            " left join (select  text, sensor_id, data_value from sensors_details) d ON (r.sensor_id=d.sensor_id and r.data_value=d.data_value) order by r.id limit 500"
                    End If
                    If gui_lang = "EN" Then
                        sql_query_addon = "select  r.sensor, (CASE WHEN d.text is NULL THEN r.data_value ELSE d.text END) as value " &
                                            "from (SELECT  s.sensor, e.data_value, e.sensor_id, e.id FROM events_details e, sensors_en s " &
                                            "where (e.insert_date >= @from_date) and (e.insert_date <= @to_date) and (e.event_id=@event_id) and (e.sensor_id=s.sensor_id)  order by e.id limit 500) r " &
                                            " left join (select  text, sensor_id, data_value from sensors_details_en) d ON (r.sensor_id=d.sensor_id and r.data_value=d.data_value) order by r.id limit 500"
                    End If
                    Dim _da As New MySqlDataAdapter(sql_query_addon, conn)
                    _da.SelectCommand.Parameters.AddWithValue("@from_date", from_date)
                    _da.SelectCommand.Parameters.AddWithValue("@to_date", to_date)
                    ' The date range comes from the form-wide from_date and to_date, and the event
                    ' id from column EVENT_ID_COL of the selected row.
                    _da.SelectCommand.Parameters.AddWithValue("@event_id", DataGridView_collected_data.Item(EVENT_ID_COL, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value.ToString)
                    _da.Fill(_table)
                    DataGridView_event_detals.DataSource = _table
                    DataGridView_event_detals.RowHeadersWidth = 30
                    DataGridView_event_detals.Columns(0).Width = 260
                    ' Column 1 fills whatever width remains after column 0 and the row headers,
                    ' but never less than 200. For example, a 600-pixel grid gives 600 - 260 - 30
                    ' = 310, while a 450-pixel grid would leave 160 and so gets 200.
                    If (DataGridView_event_detals.Width - DataGridView_event_detals.Columns(0).Width - DataGridView_event_detals.RowHeadersWidth) > 200 Then
                        DataGridView_event_detals.Columns(1).Width = (DataGridView_event_detals.Width - DataGridView_event_detals.Columns(0).Width - DataGridView_event_detals.RowHeadersWidth)
                    Else
                        DataGridView_event_detals.Columns(1).Width = 200
                    End If
                    If gui_lang = "UA" Then
                        DataGridView_event_detals.Columns(0).HeaderText = "Назва"
                        DataGridView_event_detals.Columns(1).HeaderText = "Значення"
                    End If
                    If gui_lang = "RU" Then
                        DataGridView_event_detals.Columns(0).HeaderText = "Название"
                        DataGridView_event_detals.Columns(1).HeaderText = "Значение"
                    End If
                    If gui_lang = "EN" Then
                        DataGridView_event_detals.Columns(0).HeaderText = "Title"
                        DataGridView_event_detals.Columns(1).HeaderText = "Value"
                    End If
                    ' Only one of the two detail grids is visible at a time; do_detail_color and
                    ' load_map(True, EVENT_DATA) are then called for this view.
                    DataGridView_event_detals.Visible = True
                    DataGridView_object_detail.Visible = False
                    do_detail_color()
                    load_map(True, EVENT_DATA)
                End If
                'This action for "object_name" only
                If DataGridView_collected_data.SelectedCells.Item(0).ColumnIndex = 1 Then
                    ' The object name from column 1 is the key used below to find the object's row
                    ' in the objects grid.
                    object_column = DataGridView_collected_data(1, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value
                    Dim row_number As Integer = 0
                    If gui_lang = "UA" Then : Label_detail.Text = "ОБ'ЄКТА" : End If
                    If gui_lang = "RU" Then : Label_detail.Text = "ОБЪЕКТА" : End If
                    If gui_lang = "EN" Then : Label_detail.Text = "OF OBJECT" : End If
                    If gui_lang = "UA" Then
                        Label_object.Text = "Час: " & DataGridView_collected_data(0, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value & NewLine &
                            "Об'єкт: " & DataGridView_collected_data(1, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value & NewLine &
                            "Подія: " & DataGridView_collected_data(2, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value
                    End If
                    If gui_lang = "RU" Then
                        Label_object.Text = "Время: " & DataGridView_collected_data(0, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value & NewLine &
                            "Объект: " & DataGridView_collected_data(1, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value & NewLine &
                            "Событие: " & DataGridView_collected_data(2, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value
                    End If
                    If gui_lang = "EN" Then
                        Label_object.Text = "Time: " & DataGridView_collected_data(0, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value & NewLine &
                            "Object: " & DataGridView_collected_data(1, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value & NewLine &
                            "Event: " & DataGridView_collected_data(2, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value
                    End If
                    'construction for detail - main sql_query part
                    sql_query_addon = "FROM objects where (account_id=" & account_id & ") and (name='" & (DataGridView_collected_data.Item(1, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value.ToString) & "' ) )"
                    ' Each of the six united selects returns one field of this account's object
                    ' with the selected name, or a single space when that field is NULL.
                    sql_query = "( SELECT IF( (select name " & sql_query_addon & " is NULL,' ',(select name " & sql_query_addon & ") )"
                    sql_query = sql_query & " UNION (SELECT IF( (select description " & sql_query_addon & " is NULL,' ',(select description " & sql_query_addon & ") )"
                    sql_query = sql_query & " UNION (SELECT IF( (select notes " & sql_query_addon & " is NULL,' ',(select notes " & sql_query_addon & ") )"
                    sql_query = sql_query & " UNION (SELECT IF( (select contacts " & sql_query_addon & " is NULL,' ',(select contacts " & sql_query_addon & ") )"
                    sql_query = sql_query & " UNION (SELECT IF( (select device_code " & sql_query_addon & " is NULL,' ',(select device_code " & sql_query_addon & ") )"
                    sql_query = sql_query & " UNION (SELECT IF( (select device_phone " & sql_query_addon & " is NULL,' ',(select device_phone " & sql_query_addon & ") )"
                    ' The object detail grid is rebuilt from scratch each time. Rows and columns
                    ' are cleared, then two columns are added with headers in the current
                    ' language.
                    DataGridView_object_detail.Rows.Clear()
                    DataGridView_object_detail.Columns.Clear()
                    If gui_lang = "UA" Then : DataGridView_object_detail.Columns.Add("thing", "Назва") : End If
                    If gui_lang = "RU" Then : DataGridView_object_detail.Columns.Add("thing", "Название") : End If
                    If gui_lang = "EN" Then : DataGridView_object_detail.Columns.Add("thing", "Title") : End If
                    If gui_lang = "UA" Then : DataGridView_object_detail.Columns.Add("value", "Значення") : End If
                    If gui_lang = "RU" Then : DataGridView_object_detail.Columns.Add("value", "Значение") : End If
                    If gui_lang = "EN" Then : DataGridView_object_detail.Columns.Add("value", "Value") : End If
                    DataGridView_object_detail.RowHeadersWidth = 30
                    DataGridView_object_detail.Columns(0).Width = 210
                    ' Uses the same width rule as the event grid, but with column 0 at 210 and a
                    ' floor of 270. A 400-pixel grid leaves 400 - 210 - 30 = 160 and so gets 270.
                    If (DataGridView_object_detail.Width - DataGridView_object_detail.Columns(0).Width - DataGridView_object_detail.RowHeadersWidth) > 200 Then
                        DataGridView_object_detail.Columns(1).Width = (DataGridView_object_detail.Width - DataGridView_object_detail.Columns(0).Width - DataGridView_object_detail.RowHeadersWidth)
                    Else
                        DataGridView_object_detail.Columns(1).Width = 270
                    End If
                    ' Every objects-grid row whose column 1 equals the object name adds one detail
                    ' row per column except the last three, with the column header as the name and
                    ' the cell as the value. Ten columns, for example, give rows for columns 0 to
                    ' 6. Several matching rows would append their details one after another.
                    For Each row As DataGridViewRow In DataGridView_objects_data.Rows
                        If Not row.IsNewRow Then
                            If DataGridView_objects_data.Item(1, row.Index).Value.Equals(object_column) Then
                                For _count As Integer = 0 To DataGridView_objects_data.Columns.Count - 1 - 3
                                    ' row_number counts the rows added so far, so row_number - 1
                                    ' is the index of the row just added.
                                    DataGridView_object_detail.Rows.Add(1)
                                    row_number += 1
                                    DataGridView_object_detail.Item(0, row_number - 1).Value = DataGridView_objects_data.Columns(_count).HeaderText
                                    DataGridView_object_detail.Item(1, row_number - 1).Value = DataGridView_objects_data.Item(_count, row.Index).Value
                                Next
                            End If
                        End If
                    Next
                    ' Here the object grid is shown and the event grid hidden, the reverse of the
                    ' column 0 case, and load_map is called with the same arguments.
                    DataGridView_object_detail.Visible = True
                    DataGridView_event_detals.Visible = False
                    load_map(True, EVENT_DATA)
                End If
                'This action for make nariad
                If DataGridView_collected_data.SelectedCells.Item(0).ColumnIndex = 2 And user_profile.nariad = True Then
                    ' If gui_lang is none of the three languages, no dialog is shown,
                    ' button_action keeps its default value, and nothing is inserted.
                    Dim button_action As DialogResult
                    If gui_lang = "UA" Then
                        button_action = MessageBox.Show("Створити ""Наряд"" для """ & DataGridView_collected_data.Item(1, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value.ToString & """?", "Створення ""Наряду""", MessageBoxButtons.OKCancel)
                    End If
                    If gui_lang = "RU" Then
                        button_action = MessageBox.Show("Создать ""Наряд"" для """ & DataGridView_collected_data.Item(1, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value.ToString & """?", "Создание ""Наряда""", MessageBoxButtons.OKCancel)
                    End If
                    If gui_lang = "EN" Then
                        button_action = MessageBox.Show("Create ""Order"" for """ & DataGridView_collected_data.Item(1, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value.ToString & """?", "Creation of ""Order""", MessageBoxButtons.OKCancel)
                    End If
                    If button_action = DialogResult.OK Then
                        Dim command As New MySqlCommand
                        command.Connection = conn
                        ' The order records the object name, the event text from column 2 as
                        ' opening notes, the logged-in user and the account id, all passed as
                        ' parameters.
                        command.CommandText = "INSERT INTO patrols (`object_name`, `open_notes`, `open_user`, `account_id`) VALUES (@object_name, @open_notes, @open_user, @account_id)"
                        command.Parameters.AddWithValue("@object_name", DataGridView_collected_data.Item(1, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value.ToString)
                        command.Parameters.AddWithValue("@open_notes", DataGridView_collected_data.Item(2, DataGridView_collected_data.SelectedCells.Item(0).RowIndex).Value.ToString)
                        command.Parameters.AddWithValue("@open_user", account_user)
                        command.Parameters.AddWithValue("@account_id", CStr(account_id))
                        ' The reader is opened and closed at once only to execute the insert. The
                        ' view then switches to the third tab (index 2).
                        command.ExecuteReader().Close()
                        TabControl1.SelectedIndex = 2
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the default instance of the about box without blocking; errors are ignored.
    ''' </summary>
    Private Sub ToolStripMenuItem_About_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem_About.Click
        Try
            AboutBox_about.Show()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loads the saved login settings from HKEY_CURRENT_USER under MY_REGISTRY_SUBKEY into the
    ''' account fields and the login form's checkboxes. The creation value, written last by
    ''' print_connect_file, marks that settings were saved before. When that value or the key is
    ''' absent, the test is False and only the subkey is created. Every failure is swallowed, so on
    ''' error the fields keep whatever values they already had.
    ''' </summary>
    Public Sub open_connect_file()
        Try
            Try
                If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "creation", False) Then
                    Try
                        ' Missing string values read as empty strings. The checkbox defaults are
                        ' True for both password-saving options and False for user_option.
                        account_user = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "account_user", "")
                        account_user_password = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "account_user_password", "")
                        db_account_name = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "db_account_name", "")
                        db_account_password = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "db_account_password", "")
                        '---------------------------
                        LoginForm1.CheckBox_save_account_password.Checked = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "save_password", True)
                        LoginForm1.CheckBox_save_user_password.Checked = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "save_user_password", True)
                        LoginForm1.CheckBox_user_option.Checked = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "user_option", False)
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        My.Computer.Registry.CurrentUser.CreateSubKey(MY_REGISTRY_SUBKEY)
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            Try
                My.Computer.Registry.CurrentUser.CreateSubKey(MY_REGISTRY_SUBKEY)
            Catch exc As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Writes the login settings back to the same registry key. A password is stored only when its
    ''' checkbox is ticked; otherwise an empty string overwrites any earlier value. creation is set
    ''' last, so a first save that fails partway never marks the settings as created, and
    ''' open_connect_file will then skip reading them.
    ''' </summary>
    Public Sub print_connect_file()
        Try
            Try
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "account_user", account_user)
                If LoginForm1.CheckBox_save_account_password.Checked Then
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "db_account_password", db_account_password)
                Else
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "db_account_password", "")
                End If
                If LoginForm1.CheckBox_save_user_password.Checked Then
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "account_user_password", account_user_password)
                Else
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "account_user_password", "")
                End If
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "db_account_name", db_account_name)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "save_password", LoginForm1.CheckBox_save_account_password.Checked)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "save_user_password", LoginForm1.CheckBox_save_user_password.Checked)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "user_option", LoginForm1.CheckBox_user_option.Checked)
                '---------------------------
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "creation", True)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Commits the pending cell edit, then the binding's current row, to the bound DataTable before
    ''' da_.Update sends the changes to the database. Skipping either step would leave the last edit
    ''' out of the update. The grid is reloaded afterwards.
    ''' </summary>
    Private Sub Button_object_save_Click(sender As Object, e As EventArgs) Handles Button_object_save.Click
        Try
            elem_disable()
            DataGridView_objects_data.EndEdit()
            BindingContext(DataGridView_objects_data.DataSource).EndCurrentEdit()
            ' da_ is the one adapter used by all three save buttons, so its commands have to fit
            ' the table being saved.
            da_.Update(CType(DataGridView_objects_data.DataSource, DataTable))
            load_object_data()
            If gui_lang = "UA" Then : MessageBox.Show("Зміни збережно", "Для інформації", MessageBoxButtons.OK) : End If
            If gui_lang = "RU" Then : MessageBox.Show("Изменения сохранены", "Для информации", MessageBoxButtons.OK) : End If
            If gui_lang = "EN" Then : MessageBox.Show("Changes saved", "For information", MessageBoxButtons.OK) : End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' make_object_list and elem_anable sit in their own Try, so they run even when saving
        ' failed, and the controls are re-enabled.
        Try
            make_object_list()
            elem_anable()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same save sequence as for objects, applied to the admin grid. elem_anable runs
    ''' after the catch, so the controls are re-enabled on failure too.
    ''' </summary>
    Private Sub Button_admin_save_Click(sender As Object, e As EventArgs) Handles Button_admin_save.Click
        Try
            elem_disable()
            DataGridView_admin.EndEdit()
            BindingContext(DataGridView_admin.DataSource).EndCurrentEdit()
            da_.Update(CType(DataGridView_admin.DataSource, DataTable))
            load_admin_data()
            If gui_lang = "UA" Then : MessageBox.Show("Зміни збережно", "Для інформації", MessageBoxButtons.OK) : End If
            If gui_lang = "RU" Then : MessageBox.Show("Изменения сохранены", "Для информации", MessageBoxButtons.OK) : End If
            If gui_lang = "EN" Then : MessageBox.Show("Changes saved", "For information", MessageBoxButtons.OK) : End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        elem_anable()
    End Sub
    ''' <summary>
    ''' Uses the same save sequence for the nariad grid, followed by a reload of that grid. The
    ''' controls are re-enabled whether or not the save succeeded.
    ''' </summary>
    Private Sub Button_nariad_save_Click(sender As Object, e As EventArgs) Handles Button_nariad_save.Click
        Try
            elem_disable()
            DataGridView_nariad_data.EndEdit()
            BindingContext(DataGridView_nariad_data.DataSource).EndCurrentEdit()
            da_.Update(CType(DataGridView_nariad_data.DataSource, DataTable))
            load_nariad_data()
            If gui_lang = "UA" Then : MessageBox.Show("Зміни збережно", "Для інформації", MessageBoxButtons.OK) : End If
            If gui_lang = "RU" Then : MessageBox.Show("Изменения сохранены", "Для информации", MessageBoxButtons.OK) : End If
            If gui_lang = "EN" Then : MessageBox.Show("Changes saved", "For information", MessageBoxButtons.OK) : End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        elem_anable()
    End Sub
End Class
