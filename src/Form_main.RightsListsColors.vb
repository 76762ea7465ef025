Imports MySql.Data.MySqlClient

Partial Public Class Form_main
    Inherits Form

    ''' <summary>
    ''' Applies the signed-in user's permission flags from the users table to the form's controls,
    ''' and locks and unlocks the main controls around long work. It also fills the object, group,
    ''' report and notification combo boxes from the objects grid, and paints or rewrites cells in
    ''' the objects, text-color, collected-data and event-detail grids. user_profile_refresh with
    ''' login True checks the password and ends the program on any sign-in failure; with login False
    ''' it only re-applies the flags. elem_disable and elem_anable switch the same eighteen controls
    ''' and the cursor, so they bracket a job as a pair. do_event_replace_color copies back colors
    ''' that do_objects_color and do_text_color set, so those must run before it for anything but
    ''' the default color to be copied.
    ''' </summary>
    Private Sub user_profile_refresh(ByVal login As Boolean)
        Dim command As MySqlCommand = New MySqlCommand
        Dim user_exist As Boolean = False
        user_exist = False
        Try
            command.Connection = conn
            ' Values are read back by position: GetValue(0) is user_id, 2 is the stored password
            ' and 3 through 9 are the permission flags. Reordering this column list means
            ' renumbering every GetValue below.
            command.CommandText = "SELECT user_id, user, user_password, nariad, notification, object, admin, report, export, map, account_id FROM users where account_id=@account_id and user=@user"
            ' Both filters are bound parameters and account_id is sent as text, so a row matches
            ' only when the account and the exact user name both agree.
            command.Parameters.AddWithValue("@account_id", CStr(account_id))
            command.Parameters.AddWithValue("@user", account_user)
            Using table As MySqlDataReader = command.ExecuteReader()
            ' Every matching row is processed in turn, so if more than one row matched, the last
            ' one's flags decide which controls stay visible.
            While table.Read()
                ' The password is compared only on sign-in; a later refresh with login False just
                ' re-reads the flags and re-applies them to the controls.
                If login Then
                    account_user_id = table.GetValue(0)
                    ' String.Equals is an ordinal, case-sensitive comparison against the stored
                    ' column text, so "Secret" and "secret" do not match.
                    If Not account_user_password.Equals(table.GetValue(2).ToString) Then
                        If gui_lang = "UA" Then MsgBox("Невірний пароль користувача")
                        If gui_lang = "RU" Then MsgBox("Неверный пароль пользователя")
                        If gui_lang = "EN" Then MsgBox("Invalid user password")
                        If Not conn Is Nothing Then conn.Close()
                        ' End after Me.Close stops the whole process at once, so a failed sign-in
                        ' never returns to the caller and no later line of this method runs.
                        Me.Close()
                        End
                    End If
                End If
                ' Set for any row found, even when login is False; it is only read after the loop.
                user_exist = True
                user_profile.nariad = table.GetValue(3)
                user_profile.notification = table.GetValue(4)
                user_profile.obj = table.GetValue(5)
                user_profile.admin = table.GetValue(6)
                user_profile.report = table.GetValue(7)
                user_profile.export = table.GetValue(8)
                user_profile.map = table.GetValue(9)

                ' The payment link and payment type combo are hidden in both branches; admin only
                ' decides the three save buttons, the amount box and the invoice button.
                If user_profile.admin Then
                    Button_admin_save.Visible = True
                    Button_color_save.Visible = True
                    Button_autoreplace_save.Visible = True
                    LinkLabel_payment.Visible = False
                    TextBox_amount.Visible = True
                    Button_invoice.Visible = True
                    ComboBox_payment_type.Visible = False
                Else
                    Button_admin_save.Visible = False
                    Button_color_save.Visible = False
                    Button_autoreplace_save.Visible = False
                    LinkLabel_payment.Visible = False
                    TextBox_amount.Visible = False
                    Button_invoice.Visible = False
                    ComboBox_payment_type.Visible = False
                End If

                If user_profile.export Then
                    Button_export_to_exel.Visible = True
                Else
                    Button_export_to_exel.Visible = False
                End If

                If user_profile.report Then
                    Button_do_report.Visible = True
                Else
                    Button_do_report.Visible = False
                End If

                ' Unlike the other flags, map switches both browser controls and changes the combo
                ' box's Enabled state rather than its visibility.
                If user_profile.map Then
                    WebBrowser1.Visible = True
                    WebView21.Visible = True
                    ComboBox_map_info.Enabled = True
                Else
                    WebBrowser1.Visible = False
                    WebView21.Visible = False
                    ComboBox_map_info.Enabled = False
                End If


                If user_profile.nariad Then
                    Button_nariad_save.Visible = True
                Else
                    Button_nariad_save.Visible = False
                End If

                If user_profile.notification Then
                    Button_notification_save.Visible = True
                    Button_add_notification.Visible = True
                Else
                    Button_notification_save.Visible = False
                    Button_add_notification.Visible = False
                End If

                If user_profile.obj Then
                    Button_object_save.Visible = True
                Else
                    Button_object_save.Visible = False
                End If

            End While

            ' A missing row matters only at sign-in; on a refresh with no row, the controls keep
            ' whatever visibility they had before.
            If (Not user_exist) And login Then
                If gui_lang = "UA" Then MsgBox("Невірне ім'я користувача")
                If gui_lang = "RU" Then MsgBox("Неверное имя пользователя")
                If gui_lang = "EN" Then MsgBox("Invalid user name")
                If Not conn Is Nothing Then conn.Close()
                Me.Close()
                End
            End If

            End Using
        Catch ex As Exception
            ' Without the user's row the sign-in cannot be checked, so it ends as a failed one.
            MsgBox(ex.Message)
            ' On a refresh the error is only shown, and flags and controls set before the failure
            ' stay as they are.
            If login Then
                If Not conn Is Nothing Then conn.Close()
                Me.Close()
                End
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Switches Enabled rather than Visible, so controls hidden by user_profile_refresh stay hidden
    ''' while locked. The list must match elem_anable's control for control, otherwise a control
    ''' stays locked after the job. The empty Catch leaves every control after a failing one
    ''' untouched.
    ''' </summary>
    Private Sub elem_disable()
        Try
            ' The wait cursor is set first here and only elem_anable resets it, as its last step.
            Me.Cursor = Cursors.WaitCursor

            Button_finanse_report.Enabled = False
            Button_add_sum.Enabled = False
            Button_add_account.Enabled = False
            Button_account_save.Enabled = False
            Button_object_save.Enabled = False
            Button_admin_save.Enabled = False
            Button_nariad_save.Enabled = False
            Button_refresh.Enabled = False
            Button_do_report.Enabled = False
            Button_autoreplace_save.Enabled = False
            Button_color_save.Enabled = False
            Button_notification_save.Enabled = False
            Button_add_notification.Enabled = False
            CheckBox_without_period_event.Enabled = False

            ComboBox_object.Enabled = False
            ComboBox_object_group.Enabled = False
            CheckBox_last_event.Enabled = False
            ComboBox_gui_lang.Enabled = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Permission flags are not checked here; buttons that user_profile_refresh hid stay out of
    ''' reach because only Enabled changes.
    ''' </summary>
    Private Sub elem_anable()
        Try
            Button_finanse_report.Enabled = True
            Button_add_sum.Enabled = True
            Button_add_account.Enabled = True
            Button_account_save.Enabled = True
            Button_object_save.Enabled = True
            Button_admin_save.Enabled = True
            Button_nariad_save.Enabled = True
            Button_refresh.Enabled = True
            Button_do_report.Enabled = True
            Button_autoreplace_save.Enabled = True
            Button_color_save.Enabled = True
            Button_notification_save.Enabled = True
            Button_add_notification.Enabled = True
            CheckBox_without_period_event.Enabled = True

            ComboBox_object.Enabled = True
            ComboBox_object_group.Enabled = True
            CheckBox_last_event.Enabled = True

            ComboBox_gui_lang.Enabled = True
            Me.Cursor = Cursors.Default
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each name list and its paired code list are filled in lockstep. Index 0 holds the language
    ''' placeholder in the name list and "all" in the code list, then each object row adds its name
    ''' (column 1) and device code (column 3) to both. The same index in either list therefore
    ''' refers to the same object. This pairing holds only when gui_lang is UA, RU or EN, since only
    ''' then is a placeholder added to the name lists.
    ''' </summary>
    Private Sub make_object_list()
        Try
            Dim row As DataGridViewRow
            Dim groups() As String
            Dim group_exist As Boolean
            ComboBox_notification_object.Items.Clear()
            If gui_lang = "UA" Then ComboBox_notification_object.Items.Add("Виберіть прилад")
            If gui_lang = "RU" Then ComboBox_notification_object.Items.Add("Выберите объект")
            If gui_lang = "EN" Then ComboBox_notification_object.Items.Add("Select object")

            ComboBox_notification_sensor.Items.Clear()
            If gui_lang = "UA" Then ComboBox_notification_sensor.Items.Add("Виберіть джерело оповіщення")
            If gui_lang = "RU" Then ComboBox_notification_sensor.Items.Add("Выберите источник оповещения")
            If gui_lang = "EN" Then ComboBox_notification_sensor.Items.Add("Select the source warning")

            ComboBox_notification_sensor_id.Items.Clear()
            ' The two sensor id combos get this same Russian placeholder whatever gui_lang is.
            ComboBox_notification_sensor_id.Items.Add("Выберите источник оповещения")

            ComboBox_report_sensor.Items.Clear()
            If gui_lang = "UA" Then ComboBox_report_sensor.Items.Add("Виберіть сенсор")
            If gui_lang = "RU" Then ComboBox_report_sensor.Items.Add("Выберите датчик")
            If gui_lang = "EN" Then ComboBox_report_sensor.Items.Add("Select the sensor")

            ComboBox_report_sensor_id.Items.Clear()
            ComboBox_report_sensor_id.Items.Add("Выберите источник оповещения")

            ComboBox_notification_device_code.Items.Clear()
            ComboBox_notification_device_code.Items.Add("all")

            ComboBox_object.Items.Clear()
            ComboBox_object_device_code.Items.Clear()
            ComboBox_object_device_code.Items.Add("all")
            If gui_lang = "UA" Then ComboBox_object.Items.Add("Усі прилади групи")
            If gui_lang = "RU" Then ComboBox_object.Items.Add("Все объекты группы")
            If gui_lang = "EN" Then ComboBox_object.Items.Add("All group objects")

            ComboBox_object_group.Items.Clear()
            If gui_lang = "UA" Then ComboBox_object_group.Items.Add("Усі групи")
            If gui_lang = "RU" Then ComboBox_object_group.Items.Add("Все группы")
            If gui_lang = "EN" Then ComboBox_object_group.Items.Add("All groups")

            ComboBox_report_object_list.Items.Clear()
            ComboBox_report_object_device_code_list.Items.Clear()
            ComboBox_report_object_device_code_list.Items.Add("all")
            If gui_lang = "UA" Then ComboBox_report_object_list.Items.Add("Усі прилади")
            If gui_lang = "RU" Then ComboBox_report_object_list.Items.Add("Все объекты")
            If gui_lang = "EN" Then ComboBox_report_object_list.Items.Add("All objects")

            For Each row In DataGridView_objects_data.Rows
                If Not row.IsNewRow Then
                    ' Rows whose column 0 or column 4 flag is set are left out of every list;
                    ' these are the same flags do_objects_color paints red and yellow.
                    If (Not DataGridView_objects_data.Item(4, row.Index).Value) And (Not DataGridView_objects_data.Item(0, row.Index).Value) Then
                        ' Column 16 holds a comma-separated group list. For "north,,south" Split
                        ' gives "north", "" and "south"; the empty piece is skipped and each
                        ' remaining name is added once.
                        groups = DataGridView_objects_data.Item(16, row.Index).Value.ToString.Split(","c)

                        If groups.Length > 0 Then
                            For Each item As String In groups
                                If Not item.Equals("") Then
                                    group_exist = False

                                    ' Duplicates are found by a linear scan of the items already
                                    ' in the combo, placeholder included, so a group named on many
                                    ' rows is listed only once.
                                    For Each group_item As Object In ComboBox_object_group.Items
                                        If group_item = item Then group_exist = True
                                    Next

                                    If Not group_exist Then
                                        ComboBox_object_group.Items.Add(item)
                                    End If
                                End If

                            Next
                        End If
                        ComboBox_object.Items.Add(DataGridView_objects_data.Item(1, row.Index).Value.ToString)

                        ComboBox_object_device_code.Items.Add(DataGridView_objects_data.Item(3, row.Index).Value.ToString)

                        ComboBox_report_object_list.Items.Add(DataGridView_objects_data.Item(1, row.Index).Value.ToString)
                        ComboBox_report_object_device_code_list.Items.Add(DataGridView_objects_data.Item(3, row.Index).Value.ToString)

                        ComboBox_notification_object.Items.Add(DataGridView_objects_data.Item(1, row.Index).Value.ToString)
                        ComboBox_notification_device_code.Items.Add(DataGridView_objects_data.Item(3, row.Index).Value.ToString)
                    End If
                End If
            Next
            ' Index 0 picks each placeholder; on an empty list this assignment throws and the
            ' Catch shows the message.
            ComboBox_notification_device_code.SelectedIndex = 0
            ComboBox_notification_object.SelectedIndex = 0
            ComboBox_notification_sensor.SelectedIndex = 0
            ComboBox_notification_sensor_id.SelectedIndex = 0
            ComboBox_report_sensor.SelectedIndex = 0
            ComboBox_report_sensor_id.SelectedIndex = 0

            ComboBox_object.SelectedIndex = 0
            ComboBox_object_group.SelectedIndex = 0
            ComboBox_object_device_code.SelectedIndex = 0

            ComboBox_report_object_list.SelectedIndex = 0
            ComboBox_report_object_device_code_list.SelectedIndex = 0

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Column 2 holds a hex color as text, and the "&amp;H" prefix lets ColorTranslator.FromHtml
    ''' read it as a hexadecimal number. The result colors both the pattern cell in column 1 and the
    ''' value cell itself. do_event_replace_color later copies the column 1 color, so this must run
    ''' first.
    ''' </summary>
    Private Sub do_text_color()
        Try
            Dim row As DataGridViewRow
            Dim prop_color As String
            For Each row In DataGridView_text_color.Rows
                If (Not row.IsNewRow) Then
                    ' DBNull.ToString gives an empty string, so the empty-text test already skips
                    ' DBNull cells; a text that does not parse throws and stops the loop at that
                    ' row.
                    If DataGridView_text_color.Item(2, row.Index).Value.ToString <> "" And Not DataGridView_text_color.Item(2, row.Index).Value Is DBNull.Value Then
                        prop_color = "&H" & DataGridView_text_color.Item(2, row.Index).Value.ToString
                        DataGridView_text_color.Item(1, row.Index).Style.BackColor = System.Drawing.ColorTranslator.FromHtml(prop_color)
                        DataGridView_text_color.Item(2, row.Index).Style.BackColor = System.Drawing.ColorTranslator.FromHtml(prop_color)
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A true column 0 paints that cell red, a true column 4 paints it yellow, and column 9's hex
    ''' color text paints the name in column 1 and itself. This method never clears a color it set
    ''' earlier, so a cell keeps a color from a previous run.
    ''' </summary>
    Private Sub do_objects_color()
        Try
            Dim row As DataGridViewRow
            Dim prop_color As String
            For Each row In DataGridView_objects_data.Rows
                If (Not row.IsNewRow) Then
                    If DataGridView_objects_data.Item(0, row.Index).Value Then
                        DataGridView_objects_data.Item(0, row.Index).Style.BackColor = Color.Red
                    End If

                    If DataGridView_objects_data.Item(4, row.Index).Value Then
                        DataGridView_objects_data.Item(4, row.Index).Style.BackColor = Color.Yellow
                    End If

                    If DataGridView_objects_data.Item(9, row.Index).Value.ToString <> "" And Not DataGridView_objects_data.Item(9, row.Index).Value Is DBNull.Value Then
                        prop_color = "&H" & DataGridView_objects_data.Item(9, row.Index).Value.ToString
                        DataGridView_objects_data.Item(1, row.Index).Style.BackColor = System.Drawing.ColorTranslator.FromHtml(prop_color)
                        DataGridView_objects_data.Item(9, row.Index).Style.BackColor = System.Drawing.ColorTranslator.FromHtml(prop_color)
                    End If

                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When the checkbox is on, each collected row is tested against every autoreplace rule in grid
    ''' order. Rule column 0 must occur in the row's column 1 and rule column 1 in the row's column
    ''' 2, with "%" matching anything. On a match, column 2 is overwritten with rule column 2.
    ''' </summary>
    Private Sub do_event_replace_text()
        Try
            Dim row As DataGridViewRow
            Dim row1 As DataGridViewRow

            If CheckBox_collected_text_modify.Checked Then
                For Each row In DataGridView_collected_data.Rows
                    If (Not row.IsNewRow) Then
                        For Each row1 In DataGridView_autoreplace.Rows
                            If (Not row1.IsNewRow) Then
                                ' InStr returns the 1-based position or 0, and Or with the Boolean
                                ' keeps a hit nonzero, so AndAlso treats any find as True. An
                                ' empty pattern also matches, since InStr returns 1 for an empty
                                ' search string. Later rules see already replaced text: with rules
                                ' ("%","ALARM","Door") then ("%","Door","Door open"), "ALARM 3"
                                ' ends as "Door open".
                                If ((DataGridView_autoreplace.Item(0, row1.Index).Value.ToString = "%") Or InStr(DataGridView_collected_data.Item(1, row.Index).Value.ToString, DataGridView_autoreplace.Item(0, row1.Index).Value.ToString)) AndAlso ((DataGridView_autoreplace.Item(1, row1.Index).Value.ToString = "%") Or InStr(DataGridView_collected_data.Item(2, row.Index).Value.ToString, DataGridView_autoreplace.Item(1, row1.Index).Value.ToString)) Then
                                    DataGridView_collected_data.Item(2, row.Index).Value = DataGridView_autoreplace.Item(2, row1.Index).Value
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Column 1 of each event detail row is tested against four keyword groups in turn, and both
    ''' columns 0 and 1 get the color; a later match overwrites an earlier one. For example,
    ''' "ПОРУШЕНО-КЗ" contains "ПОРУШЕНО" and turns red, then matches the second group and ends
    ''' light pink. Any error ends the loop silently, leaving later rows uncolored.
    ''' </summary>
    Private Sub do_detail_color()
        Try
            Dim row1 As DataGridViewRow
            For Each row1 In DataGridView_event_detals.Rows
                If (Not row1.IsNewRow) Then
                    If (InStr(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "ALARM") Or InStr(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "ПОРУШЕНО") Or InStr(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "НАРУШЕНО")) Then
                        DataGridView_event_detals.Item(1, row1.Index).Style.BackColor = Color.Red
                        DataGridView_event_detals.Item(0, row1.Index).Style.BackColor = Color.Red
                    End If
                    If (InStr(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "DISCHARGED") Or InStr(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "РАЗРЯЖЕНО") Or InStr(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "РОЗРЯДЖЕНО") Or InStr(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "ПОРУШЕНО-КЗ") Or InStr(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "ПОРУШЕНО-ОБРИВ") Or InStr(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "НАРУШЕНО-КЗ") Or InStr(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "НАРУШЕНО-ОБРЫВ")) Then
                        DataGridView_event_detals.Item(1, row1.Index).Style.BackColor = Color.LightPink
                        DataGridView_event_detals.Item(0, row1.Index).Style.BackColor = Color.LightPink
                    End If
                    ' \bON\b matches ON only as a whole word, so a text like ONLINE is not painted
                    ' green.
                    If (System.Text.RegularExpressions.Regex.IsMatch(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "\bON\b") Or InStr(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "ВВІМКНЕНО") Or InStr(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "ВКЛЮЧЕНО")) Then
                        DataGridView_event_detals.Item(1, row1.Index).Style.BackColor = Color.LightGreen
                        DataGridView_event_detals.Item(0, row1.Index).Style.BackColor = Color.LightGreen
                    End If
                    If (InStr(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "LOW") Or InStr(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "НИЗЬКИЙ") Or InStr(DataGridView_event_detals.Item(1, row1.Index).Value.ToString, "НИЗКИЙ")) Then
                        DataGridView_event_detals.Item(1, row1.Index).Style.BackColor = Color.Yellow
                        DataGridView_event_detals.Item(0, row1.Index).Style.BackColor = Color.Yellow
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' With the checkbox on, each collected row's column 1 is matched by value against the objects
    ''' grid's names and takes that name cell's back color, which do_objects_color set from column
    ''' 9. Column 2 is then tested against the text-color rules in the same way as the autoreplace
    ''' rules, with "%" as a wildcard. It takes the color do_text_color put on the rule's column 1,
    ''' and the last matching rule wins.
    ''' </summary>
    Private Sub do_event_replace_color()
        Try
            Dim row As DataGridViewRow
            Dim row1 As DataGridViewRow
            Dim row2 As DataGridViewRow

            If CheckBox_collected_color_modify.Checked Then
                For Each row In DataGridView_collected_data.Rows
                    If (Not row.IsNewRow) Then
                        For Each row1 In DataGridView_objects_data.Rows
                            If (Not row1.IsNewRow) Then
                                ' Matching is by value equality, not row position; a name listed
                                ' twice in the objects grid gives the color of the later row.
                                If DataGridView_collected_data.Item(1, row.Index).Value = DataGridView_objects_data.Item(1, row1.Index).Value Then
                                    DataGridView_collected_data.Item(1, row.Index).Style.BackColor = DataGridView_objects_data.Item(1, row1.Index).Style.BackColor
                                End If
                            End If
                        Next
                        For Each row2 In DataGridView_text_color.Rows
                            If (Not row2.IsNewRow) Then
                                ' The test reads column 2 as it is now, so if
                                ' do_event_replace_text ran before this, rules match the replaced
                                ' text rather than the original.
                                If ((DataGridView_text_color.Item(0, row2.Index).Value.ToString = "%") Or InStr(DataGridView_collected_data.Item(1, row.Index).Value.ToString, DataGridView_text_color.Item(0, row2.Index).Value.ToString)) AndAlso ((DataGridView_text_color.Item(1, row2.Index).Value.ToString = "%") Or InStr(DataGridView_collected_data.Item(2, row.Index).Value.ToString, DataGridView_text_color.Item(1, row2.Index).Value.ToString)) Then
                                    DataGridView_collected_data.Item(2, row.Index).Style.BackColor = DataGridView_text_color.Item(1, row2.Index).Style.BackColor
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


End Class
