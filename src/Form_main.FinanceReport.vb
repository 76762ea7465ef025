' Builds a per-account finance report for a chosen date range and keeps several combo boxes in
' step with each other. On the report button, the two picker dates go as parameters into one
' nested MySQL query over accounts, objects and balance history, and the result table is bound to
' the detail grid with headers set by column position. Changing the object group rebuilds two
' parallel combo boxes from the objects grid, so that the same index in each refers to the same
' object. Other handlers keep the sensor combos aligned or show the sensor list, several are
' empty, and Dispose releases designer components.
Imports MySql.Data.MySqlClient
Imports Microsoft.Web.WebView2.WinForms
Imports System.Threading
Imports System.ComponentModel
Imports System.Data.SqlTypes

Partial Public Class Form_main
    Inherits System.Windows.Forms.Form

    'const

    'Required by the Windows Form Designer

    Private Sub Button_finanse_report_Click(sender As Object, e As EventArgs) Handles Button_finanse_report.Click

        ' Any failure, from connecting, running the query or naming a header, ends in a message
        ' box; if Fill fails the grid keeps its previous contents.
        Try
            ' The dates are the pickers' displayed text, so the label and both query parameters
            ' use whatever format the pickers show, and the query's date comparisons depend on
            ' that format.
            from_date = DateTimePicker_from.Text
            to_date = DateTimePicker_to.Text
            Label_detail.Text = "Фінансовий звіт за період " + from_date + " - " + to_date

            Dim dt_b As New DataTable
            ' Subquery aa lists every account with its count of objects whose out_of_sevice is 0,
            ' and bb takes balance_after from each account's highest-id history row as
            ' current_balance. For example, rows with id 5 (balance 100) and id 9 (balance 80)
            ' give 80. Each later left join adds one per-account sum over history rows dated from
            ' @from_date to @to_date inclusive, chosen by type or description. Because every join
            ' is a left join, an account with no matching rows still appears, with NULL in that
            ' column. Device payments and manual payments exclude sms=1 rows, which are summed
            ' separately together with sms_num.
            Dim query As String = "select wallet_.*, mpay.Manual_Payment from (select inter_.*, wallet.Auto_Refill_Wallet from (select abon_.*, inter.Auto_Refill_Interkassa from (select mbon_.*, abon.Auto_Bonus from (select mref_.*, mbon.Manual_Bonus from (select sms.*, mref.Manual_Refill from (select da.*, sa.SMS_Payment_auto, sa.SMS_number from (select ba.*, pa.Device_Payment_auto from (select aa.*, bb.balance_after as current_balance from (select a.account_id, a.account, a.is_blocked, a.surname, a.organization, a.phone, a.email, a.lang, a.seyba, a.cashless, a.credit, a.price_per_sms, a.price_per_device, b.device_number, a.price_per_online, a.online_devices from " & vbTab & "accounts a left join (SELECT account_id, count(*) as device_number FROM objects WHERE out_of_sevice=0 group by account_id) b ON a.account_id=b.account_id ) aa left join " +
                                "(select a.id, a.account_id, a.balance_after from " & vbTab & "history_changes_balance a, " +
                                " (select max(id) as m_id from history_changes_balance group by account_id) mm where mm.m_id=a.id ) bb ON aa.account_id=bb.account_id ) ba left join (SELECT account_id, sum(amount) Device_Payment_auto FROM history_changes_balance where (operation_date >= @from_date) and (operation_date <= @to_date)  and (type='Оплата' or type='Payment') and sms<>1 group by account_id order by account_id desc limit 10000 ) pa ON ba.account_id=pa.account_id) da left join" +
                                " (SELECT account_id, sum(amount) SMS_Payment_auto, sum(sms_num) as SMS_number FROM history_changes_balance where (operation_date >= @from_date) and (operation_date <= @to_date)  and (sms=1) group by account_id order by account_id desc limit 10000 ) sa ON da.account_id=sa.account_id ) sms left join" +
                                " (SELECT account_id, sum(amount) Manual_Refill FROM history_changes_balance where (operation_date >= @from_date) and (operation_date <= @to_date)  and (type='Refill_' or type='Поповнення' or type='Пополнение') group by account_id order by account_id desc limit 10000 ) mref ON mref.account_id=sms.account_id ) mref_ left join" +
                                " (SELECT account_id, sum(amount) Manual_Bonus FROM history_changes_balance where (operation_date >= @from_date) and (operation_date <= @to_date)  and (type='Bonus_' or type='Бонус') group by account_id order by account_id desc limit 10000 ) mbon ON mbon.account_id=mref_.account_id) mbon_ left join" +
                                " (SELECT account_id, sum(amount) Auto_Bonus FROM history_changes_balance where (operation_date >= @from_date) and (operation_date <= @to_date)  and (type='3') group by account_id order by account_id desc limit 10000 ) abon ON abon.account_id=mbon_.account_id) abon_ left join" +
                                " (SELECT account_id, sum(amount) Auto_Refill_Interkassa FROM history_changes_balance where (operation_date >= @from_date) and (operation_date <= @to_date)  and (description='Auto_Interkassa') group by account_id order by account_id desc limit 10000 ) inter ON inter.account_id=abon_.account_id) inter_ left join" +
                                " (SELECT account_id, sum(amount) Auto_Refill_Wallet FROM history_changes_balance where (operation_date >= @from_date) and (operation_date <= @to_date)  and (description='Auto_Wallet_One') group by account_id order by account_id desc limit 10000 ) wallet ON wallet.account_id=inter_.account_id) wallet_ left join" +
                                " (SELECT account_id, sum(amount) Manual_Payment FROM history_changes_balance where (operation_date >= @from_date) and (operation_date <= @to_date)  and (type='Payment_' or type='Списання' or type='Списание') and sms<>1 group by account_id order by account_id desc limit 10000 ) mpay ON mpay.account_id=wallet_.account_id"


            ' The final rows are sorted by account name and capped at 10000.
            query = query + " order by wallet_.account limit 10000"

            ' The form-level adapter is replaced on each click, and Fill opens and closes conn
            ' itself if conn is closed.
            da_b = New MySqlDataAdapter(query, conn)
            ' Each named parameter appears in many subqueries, and every occurrence is bound to
            ' this one value.
            da_b.SelectCommand.Parameters.AddWithValue("@from_date", from_date)
            da_b.SelectCommand.Parameters.AddWithValue("@to_date", to_date)
            da_b.Fill(dt_b)

            DataGridView_object_detail.Enabled = False
            DataGridView_object_detail.DataSource = dt_b
            DataGridView_object_detail.Enabled = True

            ' Headers are assigned by position, so indices 0-15 follow the account columns in the
            ' innermost select list, with device_number at 13, and 16-25 follow the order of the
            ' joins. Reordering the select list or the joins shifts every label after that point,
            ' and fewer than 26 columns raises an exception here.
            DataGridView_object_detail.Columns(0).HeaderText = "ID"
            DataGridView_object_detail.Columns(1).HeaderText = "Обліковий запис"
            DataGridView_object_detail.Columns(2).HeaderText = "Заблоковано"
            DataGridView_object_detail.Columns(3).HeaderText = "ПІБ"
            DataGridView_object_detail.Columns(4).HeaderText = "Фірма"
            DataGridView_object_detail.Columns(5).HeaderText = "Телефон"
            DataGridView_object_detail.Columns(6).HeaderText = "Скринька"
            DataGridView_object_detail.Columns(7).HeaderText = "Мова"
            DataGridView_object_detail.Columns(8).HeaderText = "ТОВ Приклад"
            DataGridView_object_detail.Columns(9).HeaderText = "Безготівковий"
            DataGridView_object_detail.Columns(10).HeaderText = "Кредит, гр"
            DataGridView_object_detail.Columns(11).HeaderText = "Ціна SMS, гр/шт"
            DataGridView_object_detail.Columns(12).HeaderText = "Ціна приладу ""Monitor-MIDALIO"", гр/шт*день"
            DataGridView_object_detail.Columns(13).HeaderText = "Кількість приладів ""Monitor-MIDALIO"", шт"
            DataGridView_object_detail.Columns(14).HeaderText = "Ціна приладу ""online"", гр/шт*день"
            DataGridView_object_detail.Columns(15).HeaderText = "Кількість приладів ""online"", шт"
            DataGridView_object_detail.Columns(16).HeaderText = "Поточний баланс, гр"
            DataGridView_object_detail.Columns(17).HeaderText = "Автоматична оплата за прилади, гр"
            DataGridView_object_detail.Columns(18).HeaderText = "Автоматична оплата за SMS, гр"
            DataGridView_object_detail.Columns(19).HeaderText = "Кількість SMS, шт"
            DataGridView_object_detail.Columns(20).HeaderText = "Ручне поповнення, гр"
            DataGridView_object_detail.Columns(21).HeaderText = "Ручний бонус, гр"
            DataGridView_object_detail.Columns(22).HeaderText = "Автоматичний бонус, гр"
            DataGridView_object_detail.Columns(23).HeaderText = "Автоматичне поповнення Інтеркаса, гр"
            DataGridView_object_detail.Columns(24).HeaderText = "Автоматичне поповнення Гаманець, гр"
            DataGridView_object_detail.Columns(25).HeaderText = "Ручне списання коштів, гр"
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the object-name and device-code lists as parallel lists, where every object adds
    ''' one entry to each, so a shared index links a name to its code.
    ''' </summary>
    Private Sub ComboBox_object_group_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_object_group.SelectedIndexChanged
        Try
            ' Skipped while the startup flag is set, so the lists are not rebuilt during form
            ' initialisation.
            If startup = False Then

                ComboBox_object.Items.Clear()
                ComboBox_object_device_code.Items.Clear()

                ' Index 0 of both lists is the whole-group entry: "all" for codes and a localised
                ' label for names. With a gui_lang other than UA, RU or EN, no name label is added
                ' and the two lists fall out of alignment by one.
                ComboBox_object_device_code.Items.Add("all")

                If gui_lang = "UA" Then
                    ComboBox_object.Items.Add("Усі прилади групи")
                End If
                If gui_lang = "RU" Then
                    ComboBox_object.Items.Add("Все объекты группы")
                End If
                If gui_lang = "EN" Then
                    ComboBox_object.Items.Add("All group objects")
                End If

                For Each row As DataGridViewRow In DataGridView_objects_data.Rows
                    If row.IsNewRow = False Then
                        ' A row is listed only when the cells in columns 4 and 0 are both false;
                        ' Not is applied to the raw cell values, so they must convert to Boolean.
                        If (Not DataGridView_objects_data.Item(4, row.Index).Value) And (Not DataGridView_objects_data.Item(0, row.Index).Value) Then
                            ' Group index 0 lists every qualifying object; any other group is
                            ' matched against column 16.
                            If ComboBox_object_group.SelectedIndex = 0 Then
                                ComboBox_object.Items.Add(DataGridView_objects_data.Item(1, row.Index).Value.ToString)
                                ComboBox_object_device_code.Items.Add(DataGridView_objects_data.Item(3, row.Index).Value.ToString)
                            Else
                                ' Column 16 holds comma-separated group names compared exactly,
                                ' with no trimming. For example, "North,South" matches group
                                ' "South", but "North, South" yields " South" and does not.
                                Dim arr_g As String() = DataGridView_objects_data.Item(16, row.Index).Value.ToString.Split(","c)
                                If arr_g.Length > 0 Then
                                    For Each item_str As String In arr_g
                                        If item_str.Equals(ComboBox_object_group.Text) Then
                                            ComboBox_object.Items.Add(DataGridView_objects_data.Item(1, row.Index).Value.ToString)
                                            ComboBox_object_device_code.Items.Add(DataGridView_objects_data.Item(3, row.Index).Value.ToString)
                                            ' Leaving after the first match keeps an object from
                                            ' being added twice when its group name repeats in the
                                            ' list.
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next

                ' Selecting index 0 picks the whole-group entries. If nothing was added to a list,
                ' this throws and the catch shows the message.
                ComboBox_object.SelectedIndex = 0
                ComboBox_object_device_code.SelectedIndex = 0

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The Handles clause still wires this empty handler to its event, so the event runs with no
    ''' effect; the same holds for the empty handlers that follow.
    ''' </summary>
    Private Sub ComboBox_object_device_code_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_object_device_code.SelectedIndexChanged

    End Sub
    Private Sub ComboBox_notification_device_code_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_notification_device_code.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Changing the report type resets the object list to its first entry and shows the sensor
    ''' combo only for type index 2. An exception, such as from an empty object list, is swallowed
    ''' and leaves the sensor combo's visibility unchanged.
    ''' </summary>
    Private Sub ComboBox_report_type_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_report_type.SelectedIndexChanged
        Try
            ComboBox_report_object_list.SelectedIndex = 0

            If ComboBox_report_type.SelectedIndex = 2 Then
                ComboBox_report_sensor.Visible = True
            Else
                ComboBox_report_sensor.Visible = False
            End If

        Catch ex As Exception


        End Try
    End Sub
    Private Sub ComboBox_report_sensor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_report_sensor.SelectedIndexChanged
        Try
            ' The sensor id combo is a parallel list, so copying the index selects the id that
            ' belongs to the chosen sensor. An index outside the id list throws and is ignored.
            ComboBox_report_sensor_id.SelectedIndex = ComboBox_report_sensor.SelectedIndex
        Catch ex As Exception

        End Try
    End Sub
    Private Sub DataGridView_report_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView_report.CellContentClick
    End Sub
    Private Sub ComboBox_payment_type_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_payment_type.SelectedIndexChanged

    End Sub
    Private Sub DataGridView_accounts_CellContentClick_2(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView_accounts.CellContentClick
    End Sub
    Private Sub ComboBox_notification_sensor_id_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_notification_sensor_id.SelectedIndexChanged
    End Sub

    Private Sub TabPage1_Click(sender As Object, e As EventArgs) Handles TabPage1.Click
    End Sub
    Private Sub RichTextBox1_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox1.TextChanged

    End Sub

    Private Sub DataGridView_device_account_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView_device_account.CellContentClick

    End Sub

    Private Sub ComboBox_sum_type_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_sum_type.SelectedIndexChanged

    End Sub

    Private Sub TabPage_supervisor_Click(sender As Object, e As EventArgs) Handles TabPage_supervisor.Click

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Designer components are disposed only on an explicit dispose (disposing True), not
            ' during finalisation.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placing the base call in Finally makes the form's own cleanup run even if disposing
            ' the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
