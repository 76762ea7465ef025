Imports Microsoft.Win32

Module LoginTests

    Sub LanguageRelabelsAndIsKept()
        ' The server base must be set before the dialog builds its account link, which is this
        ' base plus index.php?lang= and the code.
        Forms.Form_main.url_server = "http://127.0.0.1/monitor/"
        Dim login = Forms.LoginForm1
        login.Show()
        ' Tuples hold the code, the combo index and the caption; the loop ends on EN, which the
        ' new dialog below must read back.
        For Each lang In {("RU", 2, "Авторизация"), ("UA", 0, "Авторизація"), ("EN", 1, "Authorization")}
            login.ComboBox_gui_lang.SelectedIndex = lang.Item2
            Check(login.Text = lang.Item3, "title for " & lang.Item1 & ": " & login.Text)
            ' GetValue returns the default empty string when the gui_lang value is absent, so a
            ' missing value fails the check instead of throwing.
            Check(Registry.GetValue("HKEY_CURRENT_USER\Monitor_MIDALIO", "gui_lang", "") = lang.Item1, "registry keeps " & lang.Item1)
            Check(login.LinkLabel_get_account.Links(0).LinkData.ToString() = "http://127.0.0.1/monitor/index.php?lang=" & lang.Item1, "link for " & lang.Item1)
        Next
        login.Close()
        ' A new dialog starts in the kept language.
        Forms.LoginForm1.Show()
        ' The dialog is closed and shown again through Forms, so its caption must come from the
        ' kept language.
        Check(Forms.LoginForm1.Text = "Authorization", "a new dialog reads EN from the registry")
        Forms.LoginForm1.Close()
    End Sub

    Sub SignInShowsTheAccount()
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            Check(main.Visible, "the main window is open")
            Dim objects = main.ComboBox_object.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToList()
            Check(objects.SequenceEqual({"All group objects", "Car 1", "Car 2", "Tracker"}), "object list: " & String.Join(",", objects))
            ShowDay(main)
            Dim names = Rows(main.DataGridView_collected_data).Select(Function(r) r.Cells(1).Value.ToString()).ToList()
            ' All seven events of the day belong to Car 1 or Car 2; Tracker has none among them.
            Check(names.Count = 7 AndAlso names.All(Function(n) n = "Car 1" Or n = "Car 2"), "events of the day: " & String.Join(",", names))
            ' The balance is matched only on its leading 126, so anything after it passes.
            Check(main.Label_account.Text.StartsWith("Account: demo, Balance: 126"), main.Label_account.Text)
            ' Each button is checked after its tab is selected, since a control on a hidden tab
            ' page reports Visible as False.
            main.TabControl1.SelectedIndex = 2
            Check(main.Button_nariad_save.Visible, "work-order save shown to admin")
            main.TabControl1.SelectedIndex = 5
            Check(main.Button_export_to_exel.Visible, "export shown to admin")
        Finally
            main.Close()
        End Try
    End Sub

    Sub RightsHideButtons()
        Dim main = SignIn("demo", "demo", "operator", "op")
        Try
            ' Two entries means the all-objects item plus Car 1 alone.
            Check(main.ComboBox_object.Items.Count = 2, "operator sees only Car 1")
            main.TabControl1.SelectedIndex = 2
            Check(Not main.Button_nariad_save.Visible, "work-order save hidden")
            main.TabControl1.SelectedIndex = 5
            Check(Not main.Button_export_to_exel.Visible, "export hidden")
            main.TabControl1.SelectedIndex = 1
            Check(main.Button_object_save.Visible, "object save shown")
        Finally
            main.Close()
        End Try
    End Sub

    Sub WrongSignInEnds()
        ' Each bad sign-in runs in a child process, which must print the matching message and end
        ' without reaching the signed-in state.
        For Each attempt In {({"demo", "demo", "admin", "wrong"}, "Invalid user password"),
                             ({"demo", "demo", "nobody", "x"}, "Invalid user name"),
                             ({"demo", "wrong", "admin", "admin"}, "Invalid account or password")}
            Dim result = SignInChild(attempt.Item1)
            Check(result.Output.Contains("message: " & attempt.Item2), "message for " & String.Join(" ", attempt.Item1) & ": " & result.Output)
            Check(Not result.Output.Contains("signed in"), "the program ended")
        Next
        ' A user query that fails ends the sign-in too, with the error.
        RootSql("RENAME TABLE users TO users_away")
        Try
            Dim result = SignInChild("demo", "demo", "admin", "admin")
            ' The message must carry the database's own error text for the missing table.
            Check(result.Output.Contains("message: Table 'midalio.users' doesn't exist") AndAlso Not result.Output.Contains("signed in"), "no users table: " & result.Output)
        Finally
            RootSql("RENAME TABLE users_away TO users")
        End Try
    End Sub
End Module
