Imports System.Reflection

''' <summary>
''' Drives the program's own forms on this one thread (My.Forms default instances are kept per
''' thread), answers its message boxes and sign-in dialog, and ends with "N passed, N failed".
''' </summary>
Module Program
    Public Passed, Failed As Integer
    ''' <summary>The texts of the message boxes closed since the current test began.</summary>
    Public Messages As New List(Of String)
    ''' <summary>The button a message box gets when it is closed.</summary>
    Public Answer As DialogResult = DialogResult.OK
    ''' <summary>Fills the sign-in dialog before OK is clicked.</summary>
    Public OnLogin As Action(Of LoginForm1)

    Public ReadOnly Forms As Monitor_MIDALIO.My.MyProject.MyForms = Monitor_MIDALIO.My.MyProject.Forms
    Public Const KEY As String = "HKEY_CURRENT_USER\Monitor_MIDALIO"
    Public Const CONNECTION As String = "server=127.0.0.1;port=3306;user id=desktop;password=DB_PASSWORD_PLACEHOLDER;database=midalio;charset=utf8"

    <STAThread>
    Function Main(args As String()) As Integer
        ' The program's settings point it at the local test database and web address.
        Microsoft.Win32.Registry.SetValue(KEY, "db_server", "127.0.0.1")
        Microsoft.Win32.Registry.SetValue(KEY, "url_server", "http://127.0.0.1/monitor/")
        Dim watcher As New Timer With {.Interval = 50}
        AddHandler watcher.Tick, AddressOf AnswerDialogs
        watcher.Start()
        ' A child run: sign in as asked, in a process of its own, for the paths that end it.
        If args.Length >= 5 AndAlso args(0) = "--sign-in" Then
            Dim signedIn = SignIn(args(1), args(2), args(3), args(4))
            Console.WriteLine("signed in")
            If args.Length = 6 AndAlso args(5) = "--exit" Then
                signedIn.menu_exit.PerformClick()
                Console.WriteLine("still running")
            End If
            Return 0
        End If

        Run("job 3: the login language relabels the dialog, is kept and sets the link", AddressOf LoginTests.LanguageRelabelsAndIsKept)
        Run("job 2: sign-in opens the account's objects, events and rights", AddressOf LoginTests.SignInShowsTheAccount)
        Run("job 2: a user with fewer rights sees fewer buttons", AddressOf LoginTests.RightsHideButtons)
        Run("job 4: the events tab's filters change the rows as their rules say", AddressOf EventTests.FiltersChangeTheRows)
        Run("job 5: a time cell lists the event's sensors, coloured", AddressOf EventTests.TimeCellShowsSensors)
        Run("job 6: an object cell lists the object's fields", AddressOf EventTests.ObjectCellShowsFields)
        Run("job 7: a text cell creates a work order, only with the right", AddressOf EventTests.TextCellCreatesWorkOrder)
        Run("job 8: an object edit and its colour are saved", AddressOf EditTests.ObjectsAreSaved)
        Run("job 9: a closed work order is stamped once and saved", AddressOf EditTests.WorkOrderIsClosedOnce)
        Run("job 13: a notification is added from the object's sources and edited", AddressOf EditTests.NotificationIsAdded)
        Run("jobs 15, 16: an admin saves users, colour rules and text rules", AddressOf EditTests.AdminSavesUsersColoursAndTexts)
        Run("jobs 8, 13, 15, 16: without a right its save is hidden; a user's objects are stamped", AddressOf EditTests.RightsLimitTheSaves)
        Run("job 10: the mileage report by speed band", AddressOf ReportTests.MileageBySpeedBand)
        Run("jobs 10, 11: the parking and motion report, and its place on the map", AddressOf ReportTests.ParkingAndMotion)
        Run("job 10: the sensor report's list, messages and figures", AddressOf ReportTests.SensorReportNeedsObjectAndSensor)
        Run("job 14: the export writes a sheet per ticked box with the grids' headers and values", AddressOf ExportTests.SheetsFollowTheTickedBoxes)
        Run("job 14: the supervisor's export is the financial report", AddressOf ExportTests.SupervisorGetsTheFinancialSheet)
        Run("jobs 17, 23: the balance history, the daily balance, top-up and the amount box", AddressOf BalanceTests.BalanceAndTopUp)
        Run("job 18: the supervisor's accounts, summary and sums within the credit", AddressOf BalanceTests.SupervisorAppliesSums)
        Run("job 19: the financial report of the period", AddressOf BalanceTests.FinancialReport)
        Run("job 20: the map page gets the event's marker, placemark and route", AddressOf MapChartTests.MapShowsTheEvent)
        Run("jobs 11, 12: a sensor report row opens the chart, which saves a PNG", AddressOf MapChartTests.ChartWindowShowsTheSensor)
        Run("job 21: the language relabels the window and is kept", AddressOf LanguageTests.LanguageRelabelsAndIsKept)
        Run("job 22: menus open their tabs, help, about and exit", AddressOf LanguageTests.MenusOpenTheirTabs)
        Run("job 24: the public calls", AddressOf LanguageTests.PublicCalls)
        Run("job 2: a wrong password, user or account ends the program with a message", AddressOf LoginTests.WrongSignInEnds)

        Console.WriteLine($"{Passed} passed, {Failed} failed")
        Return If(Failed = 0, 0, 1)
    End Function

    Sub Run(name As String, test As Action)
        Messages.Clear()
        Answer = DialogResult.OK
        Try
            test()
            Passed += 1
            Console.WriteLine("ok   " & name)
        Catch ex As Exception
            Failed += 1
            Console.WriteLine("FAIL " & name & ": " & ex.ToString())
        End Try
    End Sub

    Function Buttons(parent As Control) As IEnumerable(Of Button)
        Return parent.Controls.OfType(Of Button).Concat(parent.Controls.Cast(Of Control).SelectMany(Function(c) Buttons(c)))
    End Function

    ''' <summary>Starts the main window as the program does and signs in through LoginForm1.</summary>
    Function SignIn(account As String, password As String, user As String, userPassword As String, Optional lang As String = "EN") As Form_main
        Microsoft.Win32.Registry.SetValue(KEY, "gui_lang", lang)
        OnLogin = Sub(login)
                      login.TextBox_account.Text = account
                      login.TextBox_account_password.Text = password
                      login.TextBox_user.Text = user
                      login.TextBox_user_password.Text = userPassword
                  End Sub
        Dim main = Forms.Form_main
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    ''' <summary>Sets the period to 2026-12-01, the day of the test events, and presses Refresh.</summary>
    Sub ShowDay(main As Form_main)
        main.DateTimePicker_from.Value = New Date(2026, 12, 1)
        main.DateTimePicker_to.Value = New Date(2026, 12, 1, 23, 59, 59)
        main.Button_refresh.PerformClick()
    End Sub

    Function Rows(grid As DataGridView) As List(Of DataGridViewRow)
        Return grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).ToList()
    End Function

    ''' <summary>Runs SQL on the test database and gives the first column of the first row.</summary>
    Function Sql(text As String) As Object
        Using c As New MySqlConnection(CONNECTION)
            c.Open()
            Return New MySqlCommand(text, c).ExecuteScalar()
        End Using
    End Function

    ''' <summary>Runs SQL as the database's root, through the socket of db/serve.</summary>
    Sub RootSql(text As String)
        Using p = Process.Start(New ProcessStartInfo("mariadb", "-S /tmp/midalio-db/sock midalio -e """ & text & """") With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>Ends the program's database session on the server, as a dropped connection does.</summary>
    Sub DropConnection(main As Form_main)
        Dim conn = DirectCast(GetType(Form_main).GetField("conn", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), MySqlConnection)
        Sql("KILL " & conn.ServerThread)
    End Sub

    ''' <summary>Runs this test program as a child that signs in with the given values.</summary>
    Function SignInChild(ParamArray values() As String) As (ExitCode As Integer, Output As String)
        Dim info As New ProcessStartInfo("mono", """" & Reflection.Assembly.GetExecutingAssembly().Location & """ --sign-in " & String.Join(" ", values)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(info)
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return (p.ExitCode, output)
        End Using
    End Function

    Sub Check(condition As Boolean, what As String)
        If Not condition Then Throw New Exception(what)
    End Sub

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                Dim text = CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f))
                Console.WriteLine("message: " & text)
                Messages.Add(text)
                f.DialogResult = Answer
            ElseIf f.GetType().FullName = "System.Windows.Forms.CommonDialog+DialogForm" AndAlso f.Visible Then
                ' A file or colour dialog is accepted as the program proposes it.
                Buttons(f).First(Function(b) b.Text = "Save" OrElse b.Text = "OK").PerformClick()
            ElseIf TypeOf f Is LoginForm1 AndAlso f.Modal AndAlso f.Visible Then
                OnLogin?.Invoke(DirectCast(f, LoginForm1))
                DirectCast(f, LoginForm1).OK.PerformClick()
            End If
        Next
    End Sub
End Module
