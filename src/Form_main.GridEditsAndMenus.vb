' Event handlers for the main form's editable grids, tab and menu navigation, map switching, a
' test mail send, auto refresh and a background mileage job. Each grid's CellValueChanged handler
' stamps owner columns of the edited row through set_cell and turns the matching save button
' color_attention. Each save button commits pending edits, writes the grid's DataTable through the
' shared adapter da_ and reloads that grid. RowsRemoved and RowsAdded handlers check a per-grid
' refresh flag, so rows removed or added while that flag is set do not mark the button. The
' mileage job runs on a BackgroundWorker and reports progress to the report grid.
Imports System.Net.Mail
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json

Partial Public Class Form_main
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Milliseconds; assigned to Timer1.Interval when auto refresh is switched on.
    ''' </summary>
    Private Const PERIODIC_UPDATE As Integer = 60000

    Private Const MIN_DVIZHENIE_LEN As Integer = 10

    ''' <summary>
    ''' Writes a cell only when its value differs, and not from inside another such write, so a
    ''' CellValueChanged handler that writes into the row it handles ends also where every write
    ''' raises CellValueChanged again (Mono).
    ''' </summary>
    Private Sub set_cell(cell As DataGridViewCell, value As Object)
        ' A Static local in an instance method keeps its value between calls and is shared by
        ' every call on this form, so all grids use one guard.
        Static writing As Boolean
        ' Equals(Object, Object) accepts Nothing on either side. Writing the same value again is
        ' skipped, so the nested CellValueChanged raised by this write finds the cell already
        ' equal and returns.
        If writing OrElse Equals(cell.Value, value) Then Return
        writing = True
        Try
            cell.Value = value
        Finally
            writing = False
        End Try
    End Sub

    Private Sub Button_color_save_Click(sender As Object, e As EventArgs) Handles Button_color_save.Click
        ' The catch shows the error and elem_anable always runs. On a failed Update the reload
        ' is skipped and the grid keeps its unsaved edits.
        elem_disable()
        Try
            ' EndEdit commits the cell still being typed in, and EndCurrentEdit pushes the current
            ' row into the DataTable; without both, the last edit would not reach Update.
            DataGridView_text_color.EndEdit()
            BindingContext(DataGridView_text_color.DataSource).EndCurrentEdit()
            ' da_ is one form-level adapter shared by all save buttons; Update sends the table's
            ' added, changed and deleted rows through whatever commands it holds at that moment.
            da_.Update(CType(DataGridView_text_color.DataSource, DataTable))
            load_color_data()
            ' Each language is tested on its own; a gui_lang other than UA, RU or EN saves without
            ' any message.
            If gui_lang = "UA" Then
                MessageBox.Show("Зміни збережно", "Для інформації", MessageBoxButtons.OK)
            End If
            If gui_lang = "RU" Then
                MessageBox.Show("Изменения сохранены", "Для информации", MessageBoxButtons.OK)
            End If
            If gui_lang = "EN" Then
                MessageBox.Show("Changes saved", "For information", MessageBoxButtons.OK)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        elem_anable()
    End Sub

    ''' <summary>
    ''' Fires on every value change, not on clicks. It writes account_id into column 4 of the first
    ''' selected cell's row. With no selected cell, Item(0) throws and the empty catch leaves the
    ''' row and button unchanged.
    ''' </summary>
    Private Sub DataGridView_text_color_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView_text_color.CellValueChanged
        Try
            set_cell(DataGridView_text_color(4, DataGridView_text_color.SelectedCells.Item(0).RowIndex), account_id)
            Button_color_save.BackColor = color_attention
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A click in column 2 opens a colour picker. Cancelling changes nothing.
    ''' </summary>
    Private Sub DataGridView_text_color_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView_text_color.CellClick
        Try
            If DataGridView_text_color.SelectedCells.Item(0).ColumnIndex = 2 Then
                Dim c As New ColorDialog
                If c.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' Column 1 is painted too, so the row's label shows the chosen colour.
                    DataGridView_text_color(2, DataGridView_text_color.SelectedCells.Item(0).RowIndex).Style.BackColor = c.Color
                    DataGridView_text_color(1, DataGridView_text_color.SelectedCells.Item(0).RowIndex).Style.BackColor = c.Color
                    ' Stored as ARGB hex. Opaque red gives ToArgb &HFFFF0000 and the text
                    ' "FFFF0000". This write raises CellValueChanged, which stamps the row and
                    ' marks the save button.
                    DataGridView_text_color(2, DataGridView_text_color.SelectedCells.Item(0).RowIndex).Value = c.Color.ToArgb.ToString("X")
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DataGridView_text_color_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles DataGridView_text_color.RowsRemoved
        Try
            ' RowsRemoved also fires when the grid is cleared; while color_refresh is true the
            ' removal does not mark the button.
            If Not color_refresh Then Button_color_save.BackColor = color_attention
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button_notification_save_Click(sender As Object, e As EventArgs) Handles Button_notification_save.Click
        elem_disable()
        Try
            DataGridView_notification.EndEdit()
            BindingContext(DataGridView_notification.DataSource).EndCurrentEdit()
            ' Same commit, update and reload order as the colour save; a failed Update skips the
            ' reload and keeps the edits.
            da_.Update(CType(DataGridView_notification.DataSource, DataTable))
            load_notification_data()
            If gui_lang = "UA" Then
                MessageBox.Show("Зміни збережно", "Для інформації", MessageBoxButtons.OK)
            End If
            If gui_lang = "RU" Then
                MessageBox.Show("Изменения сохранены", "Для информации", MessageBoxButtons.OK)
            End If
            If gui_lang = "EN" Then
                MessageBox.Show("Changes saved", "For information", MessageBoxButtons.OK)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        elem_anable()
    End Sub

    ''' <summary>
    ''' As with the other grids, the row gets account_id in column 4. Column 9 additionally shows a
    ''' paid-SMS notice with price_per_sms.
    ''' </summary>
    Private Sub DataGridView_notification_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView_notification.CellValueChanged
        Try
            set_cell(DataGridView_notification(4, DataGridView_notification.SelectedCells.Item(0).RowIndex), account_id)
            Button_notification_save.BackColor = color_attention
            If DataGridView_notification.SelectedCells.Item(0).ColumnIndex = 9 Then
                ' The cell value is used directly as a Boolean, so the notice appears only when
                ' the flag turns true. A DBNull value throws and is swallowed by the empty catch.
                If DataGridView_notification(9, DataGridView_notification.SelectedCells.Item(0).RowIndex).Value Then
                    If gui_lang = "UA" Then
                        MessageBox.Show("Увага! Це платна послуга, вартість одного стандартного (до 160 латинських символів або 70 символів кирилиці) sms-повідомлення: " & price_per_sms & " гр. У випадку ""довгого"" sms-повідомлення сума буде кратна, відповідно до кількості додаткових блоків.", "Для інформації", MessageBoxButtons.OK)
                    End If
                    If gui_lang = "RU" Then
                        MessageBox.Show("Внимание! Это платная услуга, стоимость одного стандартного (до 160 латинских символов или 70 символов кириллицы) sms-сообщения: " & price_per_sms & " гр. В случае "" длинного "" sms-сообщения сумма будет кратной, в соответствии с количеством дополнительных блоков.", "Для информации", MessageBoxButtons.OK)
                    End If
                    If gui_lang = "EN" Then
                        MessageBox.Show("WARNING! This is a paid service, the cost of a standard sms (up to 160 Latin characters or 70 Cyrillic characters): " & price_per_sms & " UAH. In case of ""long""  sms-message  the amount will be multipled according to the number of additional blocks", "For information", MessageBoxButtons.OK)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DataGridView_notification_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles DataGridView_notification.RowsRemoved
        Try
            If Not notification_refresh Then Button_notification_save.BackColor = color_attention
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button_autoreplace_save_Click(sender As Object, e As EventArgs) Handles Button_autoreplace_save.Click
        elem_disable()
        Try
            DataGridView_autoreplace.EndEdit()
            BindingContext(DataGridView_autoreplace.DataSource).EndCurrentEdit()
            da_.Update(CType(DataGridView_autoreplace.DataSource, DataTable))
            ' Reloads through load_text_data, the same loader the tab at index 8 uses.
            load_text_data()

            If gui_lang = "UA" Then
                MessageBox.Show("Зміни збережно", "Для інформації", MessageBoxButtons.OK)
            End If
            If gui_lang = "RU" Then
                MessageBox.Show("Изменения сохранены", "Для информации", MessageBoxButtons.OK)
            End If
            If gui_lang = "EN" Then
                MessageBox.Show("Changes saved", "For information", MessageBoxButtons.OK)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        elem_anable()
    End Sub

    Private Sub DataGridView_autoreplace_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView_autoreplace.CellValueChanged
        Try
            set_cell(DataGridView_autoreplace(4, DataGridView_autoreplace.SelectedCells.Item(0).RowIndex), account_id)
            Button_autoreplace_save.BackColor = color_attention
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DataGridView_autoreplace_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles DataGridView_autoreplace.RowsRemoved
        Try
            If Not autoreplace_refresh Then Button_autoreplace_save.BackColor = color_attention
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same colour picker as the colour grid, with column 9 holding the hex value and column 1
    ''' mirroring the background.
    ''' </summary>
    Private Sub DataGridView_objects_data_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView_objects_data.CellClick
        Try
            If DataGridView_objects_data.SelectedCells.Item(0).ColumnIndex = 9 Then
                Dim c As New ColorDialog
                If c.ShowDialog = Windows.Forms.DialogResult.OK Then
                    DataGridView_objects_data(9, DataGridView_objects_data.SelectedCells.Item(0).RowIndex).Style.BackColor = c.Color
                    DataGridView_objects_data(1, DataGridView_objects_data.SelectedCells.Item(0).RowIndex).Style.BackColor = c.Color
                    DataGridView_objects_data(9, DataGridView_objects_data.SelectedCells.Item(0).RowIndex).Value = c.Color.ToArgb.ToString("X")
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DataGridView_objects_data_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView_objects_data.CellValueChanged
        Try
            ' Only non-admin users have the user column overwritten with account_user; for admins,
            ' whatever user they set stays. account_id is written for every user.
            If Not user_profile.admin Then set_cell(DataGridView_objects_data(USER_COL, DataGridView_objects_data.SelectedCells.Item(0).RowIndex), account_user)
            set_cell(DataGridView_objects_data(ACCOUNT_ID_COL, DataGridView_objects_data.SelectedCells.Item(0).RowIndex), account_id)
            Button_object_save.BackColor = color_attention
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DataGridView_objects_data_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles DataGridView_objects_data.RowsRemoved
        Try
            If Not object_refresh Then Button_object_save.BackColor = color_attention
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DataGridView_admin_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView_admin.CellValueChanged
        Try
            ' The admin grid keeps account_id in column 10, unlike the column 4 of the colour,
            ' notification and autoreplace grids.
            set_cell(DataGridView_admin(10, DataGridView_admin.SelectedCells.Item(0).RowIndex), account_id)
            Button_admin_save.BackColor = color_attention
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DataGridView_admin_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles DataGridView_admin.RowsRemoved
        Try
            If Not admin_refresh Then Button_admin_save.BackColor = color_attention
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DataGridView_nariad_data_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView_nariad_data.CellValueChanged
        Try
            ' Column 9 holds account_id in this grid.
            set_cell(DataGridView_nariad_data(9, DataGridView_nariad_data.SelectedCells.Item(0).RowIndex), account_id)
            ' When column 3 is true and the order has no close time yet, column 4 gets the current
            ' time and column 7 gets the user, once.
            If DataGridView_nariad_data(3, DataGridView_nariad_data.SelectedCells.Item(0).RowIndex).Value AndAlso IsDBNull(DataGridView_nariad_data(4, DataGridView_nariad_data.SelectedCells.Item(0).RowIndex).Value) Then
                ' A plain assignment rather than set_cell. The CellValueChanged it raises
                ' re-enters this handler, but column 4 is then no longer DBNull, so the time and
                ' user are not written twice.
                DataGridView_nariad_data(4, DataGridView_nariad_data.SelectedCells.Item(0).RowIndex).Value = Now
                set_cell(DataGridView_nariad_data(7, DataGridView_nariad_data.SelectedCells.Item(0).RowIndex), account_user)
            End If
            Button_nariad_save.BackColor = color_attention
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rows added while nariad_refresh is false are stamped with account_id in column 9 and
    ''' account_user in column 6, both in the row of the first selected cell. Rows added by a load
    ''' with the flag set are left alone.
    ''' </summary>
    Private Sub DataGridView_nariad_data_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles DataGridView_nariad_data.RowsAdded
        Try
            If Not nariad_refresh Then
                set_cell(DataGridView_nariad_data(9, DataGridView_nariad_data.SelectedCells.Item(0).RowIndex), account_id)
                set_cell(DataGridView_nariad_data(6, DataGridView_nariad_data.SelectedCells.Item(0).RowIndex), account_user)
                Button_nariad_save.BackColor = color_attention
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        Try

            ' Only tabs 1, 2, 4, 6, 7, 8, 9 and 10 load data on selection; tabs 0, 3 and 5 load
            ' nothing here. A loader that throws is silently ignored.
            If TabControl1.SelectedIndex = 1 Then
                load_object_data()
            End If
            If TabControl1.SelectedIndex = 2 Then
                load_nariad_data()
            End If
            If TabControl1.SelectedIndex = 4 Then
                load_notification_data()
            End If
            If TabControl1.SelectedIndex = 6 Then
                load_admin_data()
            End If
            If TabControl1.SelectedIndex = 7 Then
                load_color_data()
            End If
            If TabControl1.SelectedIndex = 8 Then
                load_text_data()
            End If
            If TabControl1.SelectedIndex = 9 Then
                load_balance_data()
            End If

            If TabControl1.SelectedIndex = 10 Then
                load_account_data()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CheckBox_without_period_event_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_without_period_event.CheckedChanged
        Try
            ' During startup the reload is skipped, so initialising the controls does not query
            ' the data several times.
            If Not startup Then load_collected_data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBox_object_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_object.SelectedIndexChanged
        Try
            ' The device code list is kept in step by index, so both combo boxes must hold the
            ' same objects in the same order. An index missing from the device list throws before
            ' the reload, and the reload is skipped.
            ComboBox_object_device_code.SelectedIndex = ComboBox_object.SelectedIndex
            If Not startup Then load_collected_data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CheckBox_last_event_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_last_event.CheckedChanged
        Try
            If Not startup Then load_collected_data()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each menu handler selects a tab and unchecks CheckBox_wide. Setting SelectedIndex raises
    ''' TabControl1_SelectedIndexChanged, which loads data for tabs 1, 2 and 6.
    ''' </summary>
    Private Sub ОбъектыToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ОбъектыToolStripMenuItem.Click
        TabControl1.SelectedIndex = 1
        CheckBox_wide.Checked = False
    End Sub

    ''' <summary>
    ''' The Handles clause decides which item triggers this handler: АдминToolStripMenuItem, not the
    ''' item in the method's name.
    ''' </summary>
    Private Sub ПодключениеToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles АдминToolStripMenuItem.Click
        TabControl1.SelectedIndex = 6
        CheckBox_wide.Checked = False
    End Sub

    Private Sub Отчет1ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles СобытиеToolStripMenuItem.Click
        TabControl1.SelectedIndex = 0
        CheckBox_wide.Checked = False
    End Sub

    Private Sub Отчет2ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles НарядToolStripMenuItem.Click
        TabControl1.SelectedIndex = 2
        CheckBox_wide.Checked = False
    End Sub

    Private Sub ОтчетыToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ОтчетыToolStripMenuItem.Click
        TabControl1.SelectedIndex = 3
        CheckBox_wide.Checked = False
    End Sub

    Private Sub ЭкспортToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ЭкспортToolStripMenuItem.Click
        TabControl1.SelectedIndex = 5
        CheckBox_wide.Checked = False
    End Sub


    Private Sub ComboBox_map_type_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_map_type.SelectedIndexChanged
        Try
            ' Late-bound COM FileSystemObject; GetAbsolutePathName resolves the map file name
            ' against the current directory, and New Uri turns that absolute path into a file URI
            ' for WebView21.
            fs = CreateObject("Scripting.FileSystemObject")
            ' Index 1 loads the Yandex page and hides the traffic option; index 0 loads the Google
            ' page and shows it. Any other index leaves the map as it is.
            If ComboBox_map_type.SelectedIndex = 1 Then
                f_r_name = fs.GetAbsolutePathName(YANDEX_FILE)
                WebView21.Source = New Uri(f_r_name)
                CheckBox_traffic.Visible = False
            End If
            If ComboBox_map_type.SelectedIndex = 0 Then
                CheckBox_traffic.Visible = True
                f_r_name = fs.GetAbsolutePathName(GOOGLE_FILE)
                WebView21.Source = New Uri(f_r_name)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Button_send_Click(sender As Object, e As EventArgs) Handles Button_send.Click

        ' Sends a fixed test message over TLS, with the mail password of the registry value
        ' smtp_password. A failed send shows its error.
        Dim smtpClient As New SmtpClient()
        Dim mail As New MailMessage()
        Try

            smtpClient.Host = "mail.service.example"
            ' Port 587 with EnableSsl makes SmtpClient upgrade the connection with STARTTLS.
            smtpClient.Port = 587
            smtpClient.EnableSsl = True
            smtpClient.Credentials = New System.Net.NetworkCredential("support@service.example", CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "smtp_password", "")))

            mail.From = New MailAddress("support@service.example", "МОНИТОР ОКО")
            mail.To.Add(New MailAddress("recipient@mail.example"))
            mail.Body = "ТЕСТОВОЕ СООБЩЕНИЕ"
            mail.Subject = "АВТОМАТИЧЕСКОЕ СООБЩЕНИЕ"
            ' Send is synchronous and blocks the UI thread until the server answers or the client
            ' timeout runs out.
            smtpClient.Send(mail)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    Private Sub CheckBox_auto_refresh_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_auto_refresh.CheckedChanged
        Try
            If CheckBox_auto_refresh.Checked Then
                Timer1.Interval = PERIODIC_UPDATE
                Timer1.Enabled = True
                Timer1.Interval = 1000
                Application.DoEvents()
            Else
                ' Unchecking only disables Timer1; the interval is left as set.
                Timer1.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Background job that sums mileage per object for from_date to to_date: amount_distance is the
    ''' total and amount_distance_10 to amount_distance_40 are the speed bands.
    ''' </summary>
    Private Sub bw_probeg_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            ' Reuses the form's connection conn.
            conn_ = conn
            Dim cmd_ As New MySqlCommand
            Dim sql As String
            Dim device_code As String = ""
            Dim index As Integer = 0
            Dim count_ As Integer = 0
            Dim first_row As Boolean = False
            Dim new_date As Boolean = False

            Dim lon As String = ""
            Dim lat As String = ""

            Dim lon_old As String = ""
            Dim lat_old As String = ""
            Dim speed_ As String
            Dim distance, amount_distance, amount_distance_10, amount_distance_20, amount_distance_30, amount_distance_40, speed_val As Double
            distance = 0 : amount_distance = 0 : amount_distance_10 = 0 : amount_distance_20 = 0 : amount_distance_30 = 0 : amount_distance_40 = 0
            speed_val = 0
            Dim bgw = DirectCast(sender, System.ComponentModel.BackgroundWorker)
            ' Reporting 0 first resets the shown progress before any object is queried.
            bgw.ReportProgress(0)

            ' Items are processed from index 1 to Count - 1, so item 0 is never queried. With 5
            ' items, indexes 1 to 4 run. With 1 item, count_ is 0, the loop does not run, and the
            ' progress division below is never reached.
            count_ = ComboBox_report_object_list.Items.Count - 1
            For index = 1 To count_
                If Not first_row Then
                    ' The device code and the name come from two parallel lists at the same index,
                    ' so both combo boxes must have matching order.
                    device_code = ComboBox_report_object_device_code_list.Items.Item(index).ToString
                    Dim name_ As String = ComboBox_report_object_list.Items.Item(index).ToString
                End If

                lon_old = "" : lat_old = ""
                ' Totals and the previous point are reset for each object, so one object's mileage
                ' never carries into the next.
                distance = 0 : amount_distance = 0 : amount_distance_10 = 0 : amount_distance_20 = 0 : amount_distance_30 = 0 : amount_distance_40 = 0
                speed_val = 0
                ' Parameters bind device, period and account_id. At most 200000 rows are read for
                ' each object, and they come unsorted.
                sql = "SELECT  e.insert_date, e.lon, e.lat, e.speed, e.sat_number, e.gps_validity FROM events e where (e.device_code=@device_code) and (e.insert_date >= @from_date) and (e.insert_date <= @to_date) and (e.account_id=@account_id)  limit " & 200000
                Dim dt As New DataTable
                Dim da As New MySqlDataAdapter(sql, conn_)
                da.SelectCommand.Parameters.AddWithValue("@device_code", device_code)
                da.SelectCommand.Parameters.AddWithValue("@from_date", from_date)
                da.SelectCommand.Parameters.AddWithValue("@to_date", to_date)
                da.SelectCommand.Parameters.AddWithValue("@account_id", account_id)
                da.Fill(dt)
                ' Sorting by insert_date in memory makes each segment join fixes that follow each
                ' other in time.
                Dim result() As DataRow = dt.Select("", "insert_date")
                new_date = False
                For row_ As Integer = 0 To result.Length - 1
                    If Not new_date Then
                        Dim date_ As String
                        date_ = result(row_)(0).ToString
                        new_date = True
                    Else
                        Dim date_ As String
                        date_ = result(row_)(0).ToString
                    End If
                    lon = result(row_)(1).ToString
                    lat = result(row_)(2).ToString
                    speed_ = result(row_)(3).ToString
                    ' An empty speed keeps the previous row's speed_val. A non-numeric string
                    ' fails the implicit conversion, and the outer catch ends the whole job.
                    If speed_ <> "" Then speed_val = speed_
                    ' Points without coordinates, or slower than SPEED_MIN, neither add distance
                    ' nor become the new start. The next qualifying point is measured from the
                    ' last one that qualified.
                    If (lon <> "" And lat <> "") And speed_val >= SPEED_MIN Then
                        ' The first qualifying point of an object only sets the start of the first
                        ' segment.
                        If (lon_old <> "" And lat_old <> "") Then
                            distance = calculateDistance(lat_old, lon_old, lat, lon)
                            amount_distance += distance
                            ' The end point's speed picks the band: up to 20, over 20 to 60, over
                            ' 60 to 100, over 100. A 1.5 segment ending at speed 45 adds 1.5 to
                            ' amount_distance and to amount_distance_20.
                            If speed_val <= 20 Then amount_distance_10 += distance
                            If speed_val > 20 And speed_val <= 60 Then amount_distance_20 += distance
                            If speed_val > 60 And speed_val <= 100 Then amount_distance_30 += distance
                            If speed_val > 100 Then amount_distance_40 += distance
                        End If
                        lon_old = lon
                        lat_old = lat

                    End If
                Next
                ' Percent of objects done. With count_ 3, index 1 gives 33.33, which becomes 33
                ' when converted to Integer; index 3 gives 100.
                bgw.ReportProgress((100 * index) / count_)

            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub bw_probeg_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
        Try
            ' Progress is shown as the report grid's Text, on the UI thread where ProgressChanged
            ' runs.
            DataGridView_report.Text = e.ProgressPercentage.ToString
        Catch ex As Exception

        End Try
    End Sub


    Private Sub bw_probeg_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            ' Runs whether DoWork finished or stopped early, because DoWork swallows its own
            ' exceptions, so the report grid is always re-enabled.
            DataGridView_report.Enabled = True
        Catch ex As Exception

        End Try
    End Sub

End Class
