Imports Microsoft.Win32

Module LoginTests
    Private ReadOnly Forms As Monitor_MIDALIO.My.MyProject.MyForms = Monitor_MIDALIO.My.MyProject.Forms

    Sub LanguageRelabelsAndIsKept()
        Forms.Form_main.url_server = "http://127.0.0.1/monitor/"
        Dim login = Forms.LoginForm1
        login.Show()
        For Each lang In {("RU", 2, "Авторизация"), ("UA", 0, "Авторизація"), ("EN", 1, "Authorization")}
            login.ComboBox_gui_lang.SelectedIndex = lang.Item2
            Check(login.Text = lang.Item3, "title for " & lang.Item1 & ": " & login.Text)
            Check(Registry.GetValue("HKEY_CURRENT_USER\Monitor_MIDALIO", "gui_lang", "") = lang.Item1, "registry keeps " & lang.Item1)
            Check(login.LinkLabel_get_account.Links(0).LinkData.ToString() = "http://127.0.0.1/monitor/index.php?lang=" & lang.Item1, "link for " & lang.Item1)
        Next
        login.Close()
        ' A new dialog starts in the kept language.
        Forms.LoginForm1.Show()
        Check(Forms.LoginForm1.Text = "Authorization", "a new dialog reads EN from the registry")
        Forms.LoginForm1.Close()
    End Sub
End Module
