Imports System.Net
Imports Microsoft.Win32

Module LanguageTests
    Sub LanguageRelabelsAndIsKept()
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            ' index, code, events tab, report types, label start, about link
            For Each lang In {(0, "UA", "Подія", "Пробіг,Стоянка/Рух,Дані", "Обліковий запис: demo, Баланс: ", "web-сторінка виробника"),
                              (2, "RU", "Событие", "Пробег,Стоянка/Движение,Данные", "Учетная запись: demo, Баланс: ", "Сайт производителя"),
                              (1, "EN", "Event", "Distance,Parking/Motion,Data", "Account: demo, Balance: ", "web-site of manufacturer")}
                ' Combo indexes map to codes as 0 UA, 1 EN, 2 RU. The loop ends on EN, so the
                ' checks after it and later tests see English.
                main.ComboBox_gui_lang.SelectedIndex = lang.Item1
                Check(main.TabControl1.TabPages(0).Text = lang.Item3, lang.Item2 & " tab caption: " & main.TabControl1.TabPages(0).Text)
                Check(String.Join(",", main.ComboBox_report_type.Items.Cast(Of Object)) = lang.Item4, lang.Item2 & " report list")
                ' Only the start of the label depends on the language; 100 must appear in the
                ' label in every language.
                Check(main.Label_account.Text.StartsWith(lang.Item5) AndAlso main.Label_account.Text.Contains("100"), lang.Item2 & " label: " & main.Label_account.Text)
                Check(Forms.AboutBox_about.LinkLabel1.Text = lang.Item6, lang.Item2 & " about link")
                ' The choice is kept in two places, the gui_lang value under KEY and the account's
                ' lang column, and both must hold the code.
                Check(Registry.GetValue(KEY, "gui_lang", "").ToString() = lang.Item2 AndAlso Sql("SELECT lang FROM accounts WHERE account='demo'").ToString() = lang.Item2, lang.Item2 & " kept in the registry and the account")
            Next
            ' The language is EN after the loop, so the object list's first entry is the English
            ' all-objects item.
            Check(main.ComboBox_object.Items(0).ToString() = "All group objects", "the object lists follow")
        Finally
            main.Close()
        End Try
    End Sub

    Sub MenusOpenTheirTabs()
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            ' Each menu item is paired with the tab index it must select; the event item comes
            ' last, so the window ends on tab 0.
            For Each item In {(main.ОбъектыToolStripMenuItem, 1), (main.АдминToolStripMenuItem, 6), (main.НарядToolStripMenuItem, 2), (main.ОтчетыToolStripMenuItem, 3),
                              (main.ЭкспортToolStripMenuItem, 5), (main.ОповещениеToolStripMenuItem, 4), (main.ЦветToolStripMenuItem, 7), (main.ТекстToolStripMenuItem, 8),
                              (main.БалансToolStripMenuItem, 9), (main.СобытиеToolStripMenuItem, 0)}
                item.Item1.PerformClick()
                Check(main.TabControl1.SelectedIndex = item.Item2, item.Item1.Text & " opens tab " & item.Item2)
            Next
            main.ПомощьToolStripMenuItem.PerformClick()
            ' The help item puts the English help file's address into the first link of the
            ' payment label.
            Check(main.LinkLabel_payment.Links(0).LinkData.ToString() = "http://127.0.0.1/monitor/help_en.pdf", "help address")
            main.ToolStripMenuItem_About.PerformClick()
            Check(Forms.AboutBox_about.Visible AndAlso Forms.AboutBox_about.LinkLabel1.Text = "web-site of manufacturer", "about box")
            Forms.AboutBox_about.Close()
        Finally
            main.Close()
        End Try
        ' File > Exit is tried in a child process started with --exit, so the exit ends only that
        ' process. Its output must show the sign-in but not that it is still running, and the exit
        ' code must be 0.
        Dim result = SignInChild("demo", "demo", "admin", "admin", "--exit")
        Check(result.Output.Contains("signed in") AndAlso Not result.Output.Contains("still running") AndAlso result.ExitCode = 0, "File > Exit ends the program: " & result.Output)
    End Sub

    Sub PublicCalls()
        Dim main = Forms.Form_main
        ' Results are in metres: one degree along the equator is checked to within 0.1 m, and the
        ' longer pair of points to within 3 km.
        Check(Math.Abs(main.calculateDistance(0, 0, 0, 1) - 111226.3) < 0.1, "one degree on the equator")
        Check(Math.Abs(main.calculateDistance(50.45, 30.52, 49.84, 24.03) - 467000) < 3000, "Kyiv to Lviv")
        ' The listener is started before the work item is queued, so both calls below find the
        ' loopback port open.
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 18765)
        listener.Start()
        Try
            ' Answer takes exactly two connections, one for each call below, then returns.
            Threading.ThreadPool.QueueUserWorkItem(Sub() Answer(listener, 2))
            Check(main.ReturnOmegleGET("http://127.0.0.1:18765/a?x=1") = "GET /a?x=1", "GET body")
            Check(main.ReturnOmeglePOST("http://127.0.0.1:18765/b") = "POST /b", "POST body")
        Finally
            listener.Stop()
        End Try
        ' With the listener stopped, the connection fails: the GET helper must return FAIL and the
        ' POST helper Nothing.
        Check(main.ReturnOmegleGET("http://127.0.0.1:18765/") = "FAIL" AndAlso main.ReturnOmeglePOST("http://127.0.0.1:18765/") Is Nothing, "no answer")
        Const EMULATION As String = "Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION"
        ' Deleting the key tree first, with no error if it is absent, makes the next set call find
        ' no key, so it writes nothing and returns False.
        Registry.CurrentUser.DeleteSubKeyTree(EMULATION, False)
        Check(Not Form_main.WBEmulator.SetBrowserEmulationVersion(Form_main.BrowserEmulationVersion.Version11), "no key, nothing written")
        ' With an empty key in place, setting Version11 must succeed, read back as Version11 and
        ' count as set.
        Registry.CurrentUser.CreateSubKey(EMULATION).Close()
        Check(Form_main.WBEmulator.SetBrowserEmulationVersion(Form_main.BrowserEmulationVersion.Version11) AndAlso Form_main.WBEmulator.GetBrowserEmulationVersion() = Form_main.BrowserEmulationVersion.Version11 AndAlso Form_main.WBEmulator.IsBrowserEmulationSet(), "Version11 written and read")
        ' The value is stored under this program's file name, which is taken from the first
        ' command-line argument.
        Check(CInt(Registry.CurrentUser.OpenSubKey(EMULATION).GetValue(Path.GetFileName(Environment.GetCommandLineArgs()(0)))) = &H2AF8, "the value of this program")
        ' Setting Default removes the value again, leaving the key empty.
        Form_main.WBEmulator.SetBrowserEmulationVersion(Form_main.BrowserEmulationVersion.Default)
        Check(Not Form_main.WBEmulator.IsBrowserEmulationSet(), "Default deletes the value")
        main.Close()
    End Sub

    ''' <summary>A small http server: answers each request with its method and path.</summary>
    Private Sub Answer(listener As Sockets.TcpListener, count As Integer)
        ' Serves count connections one after another; each one's client, stream and reader are
        ' disposed at the end of the Using.
        For n = 1 To count
            Using client = listener.AcceptTcpClient(), stream = client.GetStream(), reader As New StreamReader(stream)
                ' Splits the request line, such as GET /a?x=1 HTTP/1.1, into method, target and
                ' version.
                Dim request = reader.ReadLine().Split(" "c)
                ' Reads header lines up to the blank one, so the answer is written only after the
                ' whole request has been read.
                While reader.ReadLine() <> ""
                End While
                Dim body = request(0) & " " & request(1)
                ' Content-Length is the body's character count, equal to its byte count in ASCII;
                ' for GET /a?x=1 that is 10. Connection: close tells the client that no more
                ' requests come on this socket.
                Dim answer = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & body)
                stream.Write(answer, 0, answer.Length)
            End Using
        Next
    End Sub
End Module
