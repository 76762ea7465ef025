Imports System.ComponentModel
Imports System.Reflection

''' <summary>
''' Raise: GetMethod matches the exact runtime type of args against the parameter list. So
''' EventArgs.Empty finds OnTick(EventArgs), and a New CancelEventArgs finds
''' OnValidating(CancelEventArgs). NonPublic also finds protected methods that a control or timer
''' inherits from the framework classes. If no overload has that name and parameter type, GetMethod
''' returns Nothing and the Invoke throws.
''' </summary>
Module BalanceTests
    ''' <summary>Raises a protected On... method of a control, as the framework does.</summary>
    Sub Raise(target As Object, method As String, args As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
    End Sub

    Sub BalanceAndTopUp()
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            ShowDay(main)
            main.TabControl1.SelectedIndex = 9
            Dim amounts = Rows(main.DataGridView_balance).Select(Function(r) CDbl(r.Cells(3).Value)).ToList()
            ' The three amounts are expected newest first. The 126 checked next is their sum, 100
            ' + 30 − 4.
            Check(amounts.SequenceEqual({-4.0, 100.0, 30.0}), "history up to the period's end, newest first: " & String.Join(",", amounts))
            Check(main.current_balance = 126, "current balance")
            ' This row takes 6 off 126, so once the timer tick has recalculated, the balance must
            ' read 120.
            Sql("INSERT INTO history_changes_balance (balance_before, balance_after, amount, type, account_id) VALUES (126, 120, -6, 'Оплата', 1)")
            Raise(main.Timer2, "OnTick", EventArgs.Empty)
            Check(main.current_balance = 120, "the daily timer recalculates the balance")
            main.TextBox_amount.Text = "12a"
            ' A text that is not a whole number is expected to bring the message and put the box
            ' back to 30.
            Check(Messages.Contains("Enter an integer in UAH") AndAlso main.TextBox_amount.Text = "30", "whole numbers only")
            main.TextBox_amount.Text = "50"
            main.Button_invoice.PerformClick()
            ' max(id) over no matching rows gives NULL, so the IsDBNull check below catches a
            ' click that inserted no payment row.
            Dim id = Sql("SELECT max(id) FROM payment WHERE account_id=1 AND amount=50 AND status='in process'")
            Check(Not IsDBNull(id), "a payment row")
            Check(main.LinkLabel_payment.Links(0).LinkData.ToString() = "http://127.0.0.1/monitor/payments.php?id=" & id.ToString() & "&account=demo&sum=50&type=1&lang=EN", "the payment address")
        Finally
            ' Closing in Finally means a failed Check still closes this form.
            main.Close()
        End Try
    End Sub

    Sub SupervisorAppliesSums()
        Dim main = SignIn("supervisor", "super", "admin", "admin")
        Try
            ShowDay(main)
            main.TabControl1.SelectedIndex = 10
            Check(Rows(main.DataGridView_accounts).Count = 3, "all accounts")
            Dim summary = Rows(main.DataGridView_device_account).First(Function(r) r.Cells(0).Value.ToString() = "demo")
            Check(summary.Cells(1).Value.ToString() = "3" AndAlso summary.Cells(2).Value.ToString() = "1" AndAlso CDbl(summary.Cells(3).Value) = 120, "demo's devices, online devices and balance")
            main.TabControl1.SelectedIndex = 11
            main.Button_add_sum.PerformClick()
            Check(Messages.Contains("Select account!!!"), "no account chosen")
            ' type, sum, balance after: top-up, bonus, deduction within the credit, past the credit
            For Each operation In {(0, "10", 130.0), (1, "5", 135.0), (2, "35", 100.0), (2, "1000", -100.0)}
                main.ComboBox_accounts.SelectedItem = "demo"
                main.ComboBox_sum_type.SelectedIndex = operation.Item1
                main.TextBox_sum.Text = operation.Item2
                main.TextBoxBalanceNotice.Text = "test " & operation.Item2
                main.Button_add_sum.PerformClick()
                Check(CDbl(Sql("SELECT balance_after FROM history_changes_balance WHERE account_id=1 ORDER BY id DESC LIMIT 1")) = operation.Item3, "balance after " & main.ComboBox_sum_type.Text & " " & operation.Item2)
            Next
            Check(Sql("SELECT concat(type, '/', notes, '/', balance_before) FROM history_changes_balance ORDER BY id DESC LIMIT 1").ToString() = "Payment_/test 1000/100", "the history row")
            main.TextBox_sum.Text = "abc"
            ' Setting Text does not raise Validating, which WinForms raises when focus leaves the
            ' box, so the event is raised here by hand.
            Raise(main.TextBox_sum, "OnValidating", New CancelEventArgs())
            Check(Messages.Contains("Enter the amount using the separator point"), "a sum that is not a number")
            main.TextBox_sum.Text = "0"
            main.TabControl1.SelectedIndex = 10
            ClickCell(main.DataGridView_accounts, 0, RowOf(main.DataGridView_accounts, 0, "other"))
            Check(Rows(main.DataGridView_object_detail).Count = 1 AndAlso main.Label_detail.Text = "other", "the account's history in the detail grid")
        Finally
            main.Close()
        End Try
    End Sub

    Sub FinancialReport()
        Dim main = SignIn("supervisor", "super", "admin", "admin")
        Try
            main.DateTimePicker_from.Value = New Date(2026, 11, 1)
            main.DateTimePicker_to.Value = New Date(2026, 12, 1, 23, 59, 59)
            main.TabControl1.SelectedIndex = 11
            main.Button_finanse_report.PerformClick()
            Dim table = DirectCast(main.DataGridView_object_detail.DataSource, DataTable)
            Dim demo = table.Select("account='demo'").Single()
            ' These are the same three amounts that demo's balance history shows (100, 30 and -4),
            ' summed over the period set above.
            Check(CDbl(demo("Manual_Refill")) = 100 AndAlso CDbl(demo("Manual_Bonus")) = 30 AndAlso CDbl(demo("Device_Payment_auto")) = -4, "demo's sums of the period")
            Check(table.Rows.Count = 3, "one row per account")
            Messages.Clear()
            DropConnection(main)
            main.Button_finanse_report.PerformClick()
            ' With the connection dropped, the report must produce exactly one message, whatever
            ' its text.
            Check(Messages.Count = 1, "the lost connection is told: " & String.Join(",", Messages))
        Finally
            main.Close()
        End Try
    End Sub
End Module
