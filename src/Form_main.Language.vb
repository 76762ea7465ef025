' Handlers on the main form that switch the interface language, open the help document, and
' control the map panel and account balance history. The language handler saves the chosen code to
' the accounts table and the per-user registry, then relabels this form, AboutBox_about and
' Form_map from one of three parallel text blocks. It then refills four combo boxes in a fixed
' item order, resets their selections and calls make_object_list. Other handlers here also read
' the shared gui_lang value to pick help files and grid headers, so they follow the most recent
' language choice.
Imports MySql.Data.MySqlClient
Imports System.Threading
Imports System.IO
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Runtime.CompilerServices

Partial Public Class Form_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs every time the language combo changes, including when code sets its index. Steps: pick
    ''' a code, save it twice, rebuild texts and lists, reset selections, reload objects. Any
    ''' exception not caught by an inner Try lands in the outer empty Catch, which skips every later
    ''' step.
    ''' </summary>
    Private Sub ComboBox_gui_lang_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_gui_lang.SelectedIndexChanged
        Try
            Dim c As MySqlCommand = New MySqlCommand
            ' Index 0, 1 and 2 map to UA, EN and RU. Any other index, such as -1 when nothing is
            ' selected, leaves gui_lang at its previous value, and the rest of the handler uses
            ' that value.
            If ComboBox_gui_lang.SelectedIndex = 0 Then gui_lang = "UA"
            If ComboBox_gui_lang.SelectedIndex = 1 Then gui_lang = "EN"
            If ComboBox_gui_lang.SelectedIndex = 2 Then gui_lang = "RU"
            Try
                ' Uses the form's shared connection, which must already be open. A failed update
                ' is ignored, so the interface still switches language when the database is
                ' unreachable.
                c.Connection = conn
                c.CommandText = "UPDATE accounts SET lang=@lang WHERE account_id=@account_id;"
                c.Parameters.AddWithValue("@lang", gui_lang)
                ' The account id is bound as a string, not as a number.
                c.Parameters.AddWithValue("@account_id", CStr(account_id))
                c.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            Try
                ' Stores the code under HKEY_CURRENT_USER, so the choice is kept per Windows user.
                ' A registry error is ignored, just like a database error above.
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "gui_lang", gui_lang)
            Catch ex As Exception
            End Try
            ' All four lists are emptied before refilling so repeated switches do not pile up
            ' duplicate entries. The selection of each list is lost here and restored at the end
            ' of the handler.
            ComboBox_payment_type.Items.Clear()
            ComboBox_report_type.Items.Clear()
            ComboBox_map_info.Items.Clear()
            ComboBox_sum_type.Items.Clear()
            ' Each language block sets the same controls in the same order. A control added to one
            ' block must be added to the other two, or it keeps the previous language's text after
            ' a switch.
            If gui_lang = "UA" Then
                ' AboutBox_about and, further down, Form_map are separate forms reached through
                ' their default instances, so their captions change even while they are hidden.
                AboutBox_about.LinkLabel1.Text = "web-сторінка виробника"
                ' Map-info entries must stay in this order in every block. Index 0 is selected at
                ' the end of the handler, and each index must mean the same entry in every
                ' language.
                ComboBox_map_info.Items.Add("Подія об'єкта")
                ComboBox_map_info.Items.Add("Маршрут об'єкта")
                ComboBox_map_info.Items.Add("Усі події")
                ComboBox_map_info.Items.Add("Усі об'єкти")
                Button_add_account.Text = "<-- Створити обліковий запис"
                Button_account_save.Text = "Зберегти зміни"
                Button_add_sum.Text = "<-- Застосувати суму"
                Button_finanse_report.Text = "Фінансовий звіт за період"
                ' Sum types, payment types and report types keep the same order in all three
                ' blocks. Report type index 2 is the data entry checked by
                ' ComboBox_report_object_list_SelectedIndexChanged.
                ComboBox_sum_type.Items.Add("Поповнення")
                ComboBox_sum_type.Items.Add("Бонус")
                ComboBox_sum_type.Items.Add("Списання")
                ComboBox_payment_type.Items.Add("Єдиний гаманець")
                ComboBox_payment_type.Items.Add("Інтеркаса")
                ComboBox_report_type.Items.Add("Пробіг")
                ComboBox_report_type.Items.Add("Стоянка/Рух")
                ComboBox_report_type.Items.Add("Дані")
                Button_refresh.Text = "Оновити дані"
                ' Tab captions are set by position, not by page name. Reordering pages in the
                ' designer mislabels them in every language.
                TabControl1.TabPages(0).Text = "Подія"
                TabControl1.TabPages(1).Text = "Об'єкт"
                TabControl1.TabPages(2).Text = "Наряд"
                TabControl1.TabPages(3).Text = "Звіт"
                TabControl1.TabPages(4).Text = "Сповіщення"
                TabControl1.TabPages(5).Text = "Експорт"
                TabControl1.TabPages(6).Text = "Адмін"
                TabControl1.TabPages(7).Text = "Колір"
                TabControl1.TabPages(8).Text = "Текст"
                TabControl1.TabPages(9).Text = "Баланс"
                ' The eleventh tab gets a single space as its caption. TabControl1 must have at
                ' least eleven pages, or this throws and the outer Catch skips everything after it.
                TabControl1.TabPages(10).Text = " "

                ' TabControl_detal needs at least two pages. With fewer, this throws, and
                ' everything after it, including make_object_list, is skipped.
                TabControl_detal.TabPages(0).Text = "Деталізація"
                TabControl_detal.TabPages(1).Text = "Карта"
                CheckBox_big_map.Text = "окреме вікно з картою"
                CheckBox_traffic.Text = "трафік"
                CheckBox_wide.Text = "розширити"

                Form_map.Text = "Карта"

                НастройкиToolStripMenuItem.Text = "Налаштування"
                ОбъектыToolStripMenuItem.Text = "Об'єкт"
                БалансToolStripMenuItem.Text = "Баланс"
                КомандыToolStripMenuItem.Text = " "
                ОповещениеToolStripMenuItem.Text = "Сповіщення"
                ОтчетыToolStripMenuItem.Text = "Звіт"
                СервисToolStripMenuItem.Text = "Сервіс"
                СправкаToolStripMenuItem.Text = "Довідка"
                ТекстToolStripMenuItem.Text = "Текст"
                ФайлToolStripMenuItem.Text = "Файл"
                ЭкспортToolStripMenuItem.Text = "Експорт"
                ЦветToolStripMenuItem.Text = "Колір"
                ToolStripMenuItem_About.Text = "Про програму"
                menu_exit.Text = "Вихід"
                СобытиеToolStripMenuItem.Text = "Подія"
                НарядToolStripMenuItem.Text = "Наряд"
                АдминToolStripMenuItem.Text = "Адмін"

                ' The window title is the same in the UA and RU blocks but different in the EN
                ' block.
                Me.Text = "Монітор ОКО"
                Label_from.Text = "Період з"
                Label_to.Text = "по"
                CheckBox_auto_refresh.Text = "Автооновлення"

                CheckBox_collected_color_modify.Text = "Колір"
                CheckBox_collected_text_modify.Text = "Текст"

                CheckBox_without_period_event.Text = "Не відображати періодичні події"
                CheckBox_last_event.Text = "Відображати лише останню подію"

                CheckBox_without_notification.Text = "Без сповіщень"

                Button_object_save.Text = "Зберегти зміни"
                Button_nariad_save.Text = "Зберегти зміни"
                Button_do_report.Text = "Сформувати звіт"
                Button_notification_save.Text = "Зберегти зміни"
                Button_add_notification.Text = "Додати"
                Button_export_to_exel.Text = "Експорт в Excel"
                CheckBox_export_event.Text = "Події"
                CheckBox_export_report.Text = "Звіт"
                CheckBox_export_graph.Text = "Дані графіка"
                CheckBox_export_balance.Text = "Баланс"
                Button_admin_save.Text = "Зберегти зміни"
                Button_color_save.Text = "Зберегти зміни"
                Button_autoreplace_save.Text = "Зберегти зміни"
                Button_balance_query.Text = "Оновити баланс"
                Button_invoice.Text = "ПОПОВНИТИ БАЛАНС на суму, грн -->"

                ' Built from account_name, current_balance and credit as they stand at the moment
                ' of the switch. CType formats the numbers with the current culture, so a balance
                ' of 12.5 may appear as 12,5.
                Label_account.Text = "Обліковий запис: " + account_name + ", Баланс: " + CType(current_balance, String) + " грн., Кредит: " + CType(credit, String) + " грн."

                ПомощьToolStripMenuItem.Text = "Допомога"
            End If
            ' English block. Currency appears as UAH here, while the UA and RU blocks use the
            ' local abbreviation.
            If gui_lang = "EN" Then
                AboutBox_about.LinkLabel1.Text = "web-site of manufacturer"
                ComboBox_map_info.Items.Add("Event of object")
                ComboBox_map_info.Items.Add("Route of object")
                ComboBox_map_info.Items.Add("All events")
                ComboBox_map_info.Items.Add("All objects")
                Button_add_account.Text = "<-- Create account"
                Button_account_save.Text = "Save changes"
                Button_add_sum.Text = "<-- Apply amount"
                Button_finanse_report.Text = "Financial report"
                ' These three entries must stay in the same order as the Ukrainian and Russian sum
                ' types.
                ComboBox_sum_type.Items.Add("Refill_")
                ComboBox_sum_type.Items.Add("Bonus_")
                ComboBox_sum_type.Items.Add("Payment_")
                ComboBox_payment_type.Items.Add("Wallet One")
                ComboBox_payment_type.Items.Add("Interkassa")
                ComboBox_report_type.Items.Add("Distance")
                ComboBox_report_type.Items.Add("Parking/Motion")
                ComboBox_report_type.Items.Add("Data")
                Button_refresh.Text = "Update data"
                TabControl1.TabPages(0).Text = "Event"
                TabControl1.TabPages(1).Text = "Object"
                TabControl1.TabPages(2).Text = "Order"
                TabControl1.TabPages(3).Text = "Report"
                TabControl1.TabPages(4).Text = "Notification"
                TabControl1.TabPages(5).Text = "Export"
                TabControl1.TabPages(6).Text = "Admin"
                TabControl1.TabPages(7).Text = "Color"
                TabControl1.TabPages(8).Text = "Text"
                TabControl1.TabPages(9).Text = "Balance"
                ' Same blank eleventh-tab caption as in the other two blocks.
                TabControl1.TabPages(10).Text = " "

                TabControl_detal.TabPages(0).Text = "Detail"
                TabControl_detal.TabPages(1).Text = "Map"

                CheckBox_big_map.Text = "Map window"
                CheckBox_traffic.Text = "traffic"
                CheckBox_wide.Text = "wide"

                Form_map.Text = "Map"

                НастройкиToolStripMenuItem.Text = "Settings"
                ОбъектыToolStripMenuItem.Text = "Object"
                БалансToolStripMenuItem.Text = "Balance"
                КомандыToolStripMenuItem.Text = " "
                ОповещениеToolStripMenuItem.Text = "Notification"
                ОтчетыToolStripMenuItem.Text = "Report"
                СервисToolStripMenuItem.Text = "Service"
                СправкаToolStripMenuItem.Text = "Info"
                ТекстToolStripMenuItem.Text = "Text"
                ФайлToolStripMenuItem.Text = "File"
                ЭкспортToolStripMenuItem.Text = "Export"
                ЦветToolStripMenuItem.Text = "Color"
                ToolStripMenuItem_About.Text = "About"
                menu_exit.Text = "Exit"
                СобытиеToolStripMenuItem.Text = "Event"
                НарядToolStripMenuItem.Text = "Order"
                АдминToolStripMenuItem.Text = "Admin"

                ' Each language block sets its own window title, so the caption changes with the
                ' language.
                Me.Text = "Monitor MIDALIO"

                Label_from.Text = "Period from"
                Label_to.Text = "to"
                CheckBox_auto_refresh.Text = "Auto updata"

                CheckBox_collected_color_modify.Text = "Apply color"
                CheckBox_collected_text_modify.Text = "Apply text"

                CheckBox_without_period_event.Text = "Hide periodic events"
                CheckBox_last_event.Text = "Show only the last event"

                CheckBox_without_notification.Text = "Without notification"

                Button_object_save.Text = "Save changes"
                Button_nariad_save.Text = "Save changes"
                Button_do_report.Text = "Make report"
                Button_notification_save.Text = "Save changes"
                Button_add_notification.Text = "Add"
                Button_export_to_exel.Text = "Export to Excel"
                CheckBox_export_event.Text = "Events"
                CheckBox_export_report.Text = "Report"
                CheckBox_export_graph.Text = "Graph data"
                CheckBox_export_balance.Text = "Balance"
                Button_admin_save.Text = "Save changes"
                Button_color_save.Text = "Save changes"
                Button_autoreplace_save.Text = "Save changes"
                Button_balance_query.Text = "Refresh balance"
                Button_invoice.Text = "Replenish balance, UAH -->"

                ' Same account summary as in the other blocks, with English labels and UAH as the
                ' currency.
                Label_account.Text = "Account: " + account_name + ", Balance: " + CType(current_balance, String) + " UAH, Credit: " + CType(credit, String) + " UAH."

                ПомощьToolStripMenuItem.Text = "Help"
            End If
            ' Russian block. It mirrors the Ukrainian block entry for entry, so index-based code
            ' sees the same item at each position.
            If gui_lang = "RU" Then
                AboutBox_about.LinkLabel1.Text = "Сайт производителя"
                ComboBox_map_info.Items.Add("Событие объекта")
                ComboBox_map_info.Items.Add("Маршрут объекта")
                ComboBox_map_info.Items.Add("Все события")
                ComboBox_map_info.Items.Add("Все объекты")
                Button_add_account.Text = "<-- Создать учетную запись"
                Button_account_save.Text = "Сохранить изменения"
                Button_add_sum.Text = "<-- Применить сумму"
                Button_finanse_report.Text = "Финансовый отчет за период"
                ComboBox_sum_type.Items.Add("Пополнение")
                ComboBox_sum_type.Items.Add("Бонус")
                ComboBox_sum_type.Items.Add("Списание")
                ComboBox_payment_type.Items.Add("Единый кошелок")
                ComboBox_payment_type.Items.Add("Интеркасса")
                ComboBox_report_type.Items.Add("Пробег")
                ComboBox_report_type.Items.Add("Стоянка/Движение")
                ComboBox_report_type.Items.Add("Данные")
                Button_refresh.Text = "Обновить данные"
                TabControl1.TabPages(0).Text = "Событие"
                TabControl1.TabPages(1).Text = "Объект"
                TabControl1.TabPages(2).Text = "Наряд"
                TabControl1.TabPages(3).Text = "Отчет"
                TabControl1.TabPages(4).Text = "Оповещение"
                TabControl1.TabPages(5).Text = "Экспорт"
                TabControl1.TabPages(6).Text = "Админ"
                TabControl1.TabPages(7).Text = "Цвет"
                TabControl1.TabPages(8).Text = "Текст"
                TabControl1.TabPages(9).Text = "Баланс"
                ' Same blank eleventh-tab caption as in the other two blocks.
                TabControl1.TabPages(10).Text = " "

                TabControl_detal.TabPages(0).Text = "Детализация"
                TabControl_detal.TabPages(1).Text = "Карта"

                CheckBox_big_map.Text = "отдельное окно с картой"
                CheckBox_traffic.Text = "траффик"
                CheckBox_wide.Text = "расширить"

                Form_map.Text = "Карта"

                НастройкиToolStripMenuItem.Text = "Настройки"
                ОбъектыToolStripMenuItem.Text = "Объект"
                БалансToolStripMenuItem.Text = "Баланс"
                КомандыToolStripMenuItem.Text = " "
                ОповещениеToolStripMenuItem.Text = "Оповещение"
                ОтчетыToolStripMenuItem.Text = "Отчет"
                СервисToolStripMenuItem.Text = "Сервис"
                СправкаToolStripMenuItem.Text = "Справка"
                ТекстToolStripMenuItem.Text = "Текст"
                ФайлToolStripMenuItem.Text = "Файл"
                ЭкспортToolStripMenuItem.Text = "Экспорт"
                ЦветToolStripMenuItem.Text = "Цвет"
                ToolStripMenuItem_About.Text = "О программе"
                menu_exit.Text = "Выход"
                СобытиеToolStripMenuItem.Text = "Событие"
                НарядToolStripMenuItem.Text = "Наряд"
                АдминToolStripMenuItem.Text = "Админ"

                Me.Text = "Монитор ОКО"
                Label_from.Text = "Период с"
                Label_to.Text = "по"
                CheckBox_auto_refresh.Text = "Автообновление"

                CheckBox_collected_color_modify.Text = "Применить цвет"
                CheckBox_collected_text_modify.Text = "Применить текст"

                CheckBox_without_period_event.Text = "Не отображать периодические события"
                CheckBox_last_event.Text = "Отображать только последнее событие"

                CheckBox_without_notification.Text = "Без оповещений"

                Button_object_save.Text = "Сохранить изменения"
                Button_nariad_save.Text = "Сохранить изменения"
                Button_do_report.Text = "Сформировать отчет"
                Button_notification_save.Text = "Сохранить изменения"
                Button_add_notification.Text = "Добавить"
                Button_export_to_exel.Text = "Экспорт в Excel"
                CheckBox_export_event.Text = "События"
                CheckBox_export_report.Text = "Отчет"
                CheckBox_export_graph.Text = "Данные графика"
                CheckBox_export_balance.Text = "Баланс"

                Button_admin_save.Text = "Сохранить изменения"
                Button_color_save.Text = "Сохранить изменения"
                Button_autoreplace_save.Text = "Сохранить изменения"
                Button_balance_query.Text = "Обновить баланс"
                Button_invoice.Text = "ПОПОЛНИТЬ БАЛАНС на сумму, грн -->"

                ' Same balance and credit formatting as in the Ukrainian block.
                Label_account.Text = "Учетная запись: " + account_name + ", Баланс: " + CType(current_balance, String) + " грн., Кредит: " + CType(credit, String) + " грн."

                ПомощьToolStripMenuItem.Text = "Помощь"
            End If

            ' Selects the second payment entry and the first entry of each other list. This needs
            ' the lists to be filled. If gui_lang matched none of the three blocks, the lists are
            ' empty, this throws, and make_object_list is not reached.
            ComboBox_payment_type.SelectedIndex = 1
            ComboBox_report_type.SelectedIndex = 0
            ComboBox_sum_type.SelectedIndex = 0
            ' The list was cleared just above, so its index moves from -1 to 0 here. That raises
            ' ComboBox_map_info_SelectedIndexChanged and calls load_map during every language
            ' switch.
            ComboBox_map_info.SelectedIndex = 0

            ' Runs last, and only when every earlier step in the outer Try succeeded.
            make_object_list()

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Opens the help PDF for the current language from url_server. The three file names differ
    ''' only in their language suffix.
    ''' </summary>
    Private Sub ПомощьToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ПомощьToolStripMenuItem.Click
        Try
            ' LinkLabel_payment is reused to hold the URL. Clearing and re-adding replaces
            ' whatever link it held before, with one link spanning the label's whole text.
            LinkLabel_payment.Links.Clear()
            If gui_lang = "UA" Then
                LinkLabel_payment.Links.Add(0, LinkLabel_payment.Text.Length, url_server + "help_ua.pdf")
            End If
            If gui_lang = "RU" Then
                LinkLabel_payment.Links.Add(0, LinkLabel_payment.Text.Length, url_server + "help_ru.pdf")
            End If
            If gui_lang = "EN" Then
                LinkLabel_payment.Links.Add(0, LinkLabel_payment.Text.Length, url_server + "help_en.pdf")
            End If
            ' Starts the registered handler for the URL. If gui_lang is none of the three codes,
            ' no link was added, Links(0) throws, and nothing opens.
            Process.Start(LinkLabel_payment.Links(0).LinkData.ToString)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows or hides the map form's default instance. Hiding it instead of closing keeps the same
    ''' form instance for the next Show.
    ''' </summary>
    Private Sub CheckBox_big_map_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_big_map.CheckedChanged
        Try
            If CheckBox_big_map.Checked Then
                Form_map.Show()
            Else
                Form_map.Hide()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Calls addTraffic or removeTraffic, which must be defined by the page loaded in WebView21.
    ''' </summary>
    Private Sub CheckBox_traffic_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_traffic.CheckedChanged
        Try
            If CheckBox_traffic.Checked Then
                ' The returned task is not awaited. The handler returns at once, and a failure
                ' reported through that task does not reach this Catch.
                WebView21.ExecuteScriptAsync("addTraffic();")
            Else
                WebView21.ExecuteScriptAsync("removeTraffic();")
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Widening moves the detail tabs to x = TABCONTROL_DETAL_X_MIN (4); the normal position is x =
    ''' TABCONTROL_DETAL_X_NORMAL (612). The vertical position is always kept.
    ''' </summary>
    Private Sub CheckBox_wide_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_wide.CheckedChanged
        Try
            If CheckBox_wide.Checked Then
                TabControl_detal.Location = New Point(TABCONTROL_DETAL_X_MIN, TabControl_detal.Location.Y)
            Else
                TabControl_detal.Location = New Point(TABCONTROL_DETAL_X_NORMAL, TabControl_detal.Location.Y)
            End If
            ' Re-runs the form's resize logic after the move so the layout matches the new
            ' position. DBNull.Value is passed as the sender, so the resize handler must not rely
            ' on its sender being a control.
            Me.Form1_Resize(DBNull.Value, System.EventArgs.Empty)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Has no Try block, so an exception from load_map leaves this handler. It also fires when the
    ''' language handler resets this list.
    ''' </summary>
    Private Sub ComboBox_map_info_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_map_info.SelectedIndexChanged
        Call load_map(False, EVENT_DATA)
    End Sub
    ''' <summary>
    ''' Keeps the device-code list aligned with the object list, then loads sensors when the data
    ''' report is chosen.
    ''' </summary>
    Private Sub ComboBox_report_object_list_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_report_object_list.SelectedIndexChanged
        Try

            ' The two lists are parallel: the entry at index n in one must match the entry at
            ' index n in the other. If the device list is shorter, this throws and the sensor list
            ' is not loaded.
            ComboBox_report_object_device_code_list.SelectedIndex = ComboBox_report_object_list.SelectedIndex

            ' Index 2 is the data report type in every language. The startup flag blocks the
            ' sensor load while the form is still initialising.
            If Not startup And ComboBox_report_type.SelectedIndex = 2 Then
                load_report_sensor_list()

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Handles CellClick, so a click anywhere in a cell fires it. The row and column are read from
    ''' SelectedCells(0), not from e.
    ''' </summary>
    Private Sub DataGridView_accounts_CellContentClick_1(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView_accounts.CellClick
        Try
            Dim aid As Object
            Dim dt_b As DataTable
            Dim sql As String

            ' Only clicks in the first column load the balance history. Clicks in other columns do
            ' nothing.
            Const COLLUMN_CLICK As Integer = 0

            If DataGridView_accounts.Rows.Count > 0 Then
                If (DataGridView_accounts.SelectedCells(0).ColumnIndex = COLLUMN_CLICK) Then

                    ' Column 11 of the accounts grid holds the account id used as @aid. Column 0
                    ' provides the caption for Label_detail.
                    aid = DataGridView_accounts(11, DataGridView_accounts.SelectedCells(0).RowIndex).Value
                    Label_detail.Text = CType(DataGridView_accounts(0, DataGridView_accounts.SelectedCells(0).RowIndex).Value, String)
                    dt_b = New DataTable()

                    ' Returns up to 10000 balance changes dated on or before to_date, newest id
                    ' first. The column order matters because headers are assigned by position
                    ' below.
                    sql = "SELECT operation_date,balance_after,balance_before,amount,type,notes,description FROM history_changes_balance where (operation_date <= @to_date)  and (account_id=@aid) order by id desc limit 10000"
                    ' da_b is a form-level field, so the adapter for the last query stays
                    ' available after this handler returns.
                    da_b = New MySqlDataAdapter(sql, conn)
                    da_b.SelectCommand.Parameters.AddWithValue("@to_date", to_date)
                    da_b.SelectCommand.Parameters.AddWithValue("@aid", aid)
                    da_b.Fill(dt_b)

                    ' The grid is disabled while its DataSource is swapped and enabled again once
                    ' the new table is bound.
                    DataGridView_object_detail.Enabled = False
                    DataGridView_object_detail.DataSource = dt_b
                    DataGridView_object_detail.Enabled = True

                    ' Headers are set by column position to match the SELECT list. If gui_lang is
                    ' none of the three codes, the database column names remain as headers.
                    If gui_lang = "UA" Then
                        DataGridView_object_detail.Columns(0).HeaderText = "Час операції"
                        DataGridView_object_detail.Columns(1).HeaderText = "Поточний баланс, грн"
                        DataGridView_object_detail.Columns(2).HeaderText = "Баланс до операції, грн"
                        DataGridView_object_detail.Columns(3).HeaderText = "Сума операції, грн"
                        DataGridView_object_detail.Columns(4).HeaderText = "Тип операції"
                        DataGridView_object_detail.Columns(5).HeaderText = "Примітка"
                        DataGridView_object_detail.Columns(6).HeaderText = "Опис"
                    End If
                    If gui_lang = "RU" Then
                        DataGridView_object_detail.Columns(0).HeaderText = "Время операции"
                        DataGridView_object_detail.Columns(1).HeaderText = "Текущий баланс, грн"
                        DataGridView_object_detail.Columns(2).HeaderText = "Баланс до операции, грн"
                        DataGridView_object_detail.Columns(3).HeaderText = "Сумма операции, грн"
                        DataGridView_object_detail.Columns(4).HeaderText = "Тип операции"
                        DataGridView_object_detail.Columns(5).HeaderText = "Примечание"
                        DataGridView_object_detail.Columns(6).HeaderText = "Описание"
                    End If
                    If gui_lang = "EN" Then
                        DataGridView_object_detail.Columns(0).HeaderText = "Transaction time"
                        DataGridView_object_detail.Columns(1).HeaderText = "Current balance, UAH"
                        DataGridView_object_detail.Columns(2).HeaderText = "Balance before transaction, UAH"
                        DataGridView_object_detail.Columns(3).HeaderText = "Transaction amount, UAH"
                        DataGridView_object_detail.Columns(4).HeaderText = "Transaction's type"
                        DataGridView_object_detail.Columns(5).HeaderText = "Notes"
                        DataGridView_object_detail.Columns(6).HeaderText = "Description"
                    End If

                End If
            End If

        Catch ex As Exception
            ' Unlike the other handlers in this file, errors here are shown to the user in a
            ' message box instead of being ignored.
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
