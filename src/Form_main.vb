' Runs the main window's startup and holds the shared state the rest of the program reads through
' public fields. Load reads the server and database-user settings from the registry, falling back
' to the constants declared here. It then shows the login dialog, connects, and looks the account
' up by name and password. If the account is missing it exits the program. Otherwise it fills the
' account fields, loads the profile, map, objects and balance, sets the language, and runs one
' refresh, with startup raised for the whole sequence.
Imports System.ComponentModel
Imports MySql.Data.MySqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form_main
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Created empty in Load and passed to connect_to_db; the account lookup runs on it, and it is
    ''' closed before the program ends on a failed login.
    ''' </summary>
    Private conn As MySqlConnection
    Private conn_ As MySqlConnection
    Public da_ As MySqlDataAdapter
    Public data_s As DataTable
    Public da_s As MySqlDataAdapter
    Public cb_s As MySqlCommandBuilder
    Public da_b As MySqlDataAdapter

    ''' <summary>
    ''' Declared without a type, so these hold Object and every call on them is late-bound.
    ''' </summary>
    Private f
    Private fs
    Private ts
    Private f_ As Object
    Private fs_ As Object
    Private ts_ As Object
    Private f_r_name As String
    Private f_r_name_ As String

    'чтение файла
    Private Const ForReading As Short = 1
    ''' <summary>
    ''' These codes match the IOMode values of the Scripting FileSystemObject's OpenTextFile: read,
    ''' overwrite, append.
    ''' </summary>
    Private Const ForWriting As Short = 2
    Private Const ForAppending As Short = 8
    'Formats
    Private Const TristateUseDefault As Short = -2
    ''' <summary>
    ''' Matching the OpenTextFile format argument: -2 uses the system default encoding, -1 Unicode,
    ''' 0 ASCII.
    ''' </summary>
    Private Const TristateTrue As Short = -1
    Private Const TristateFalse As Short = 0

    Private Const YANDEX_FILE As String = "yandex_API_1_1.html"
    Private Const GOOGLE_FILE__ As String = "google_API_3.html"
    Private Const GOOGLE_FILE As String = "google_API_3_template.htm"
    Public Const GOOGLE_FILE_ As String = "google_API_3_template_.htm"

    Private Const MAX_BAL As Integer = 3000
    ''' <summary>
    ''' Name of the key under HKEY_CURRENT_USER from which Load reads six connection settings.
    ''' </summary>
    Public Const MY_REGISTRY_SUBKEY As String = "Monitor_MIDALIO"
    '   registry key
    Public Const db_server_default As String = "db-server.example"
    ''' <summary>
    ''' Built from the constant, so a db_server value in the registry does not change this default;
    ''' url_server is read as its own registry value.
    ''' </summary>
    Public Const url_server_default As String = "http://" & db_server_default & "/update/monitor/"
    Public db_server As String
    Public url_server As String
    ''' <summary>
    ''' Kept as text, like the other settings, because the registry value is used unchanged.
    ''' </summary>
    Public Const db_port_default As String = "3306"
    Public db_port As String
    Public Const data_base_name_default As String = "midalio"
    Public data_base_name As String
    Public db_account_name As String
    Public db_account_password As String
    Public Const db_user_name_default As String = "desktop"
    Public db_user_name As String
    Public Const db_user_password_default As String = "DB_PASSWORD_PLACEHOLDER"
    Public db_user_password As String
    Public account_user_password As String
    Public account_user As String
    Private Const SUPERVISOR As String = "supervisor"
    ''' <summary>
    ''' Load only compares this with "UA", "RU" and "EN"; any other value shows no login-failure
    ''' message and selects no language entry.
    ''' </summary>
    Public gui_lang As String

    ''' <summary>
    ''' account_id, account_name, price_per_sms and credit are filled from the matched accounts row
    ''' in Load.
    ''' </summary>
    Public account_id As Integer
    Public account_user_id As Integer
    Public current_balance As Double
    Public price_per_sms As Double
    Private credit As Double
    Public account_name As String
    Public balance_view As Boolean

    Private Const COLLECTED_DATA_LIMIT As Integer = 100000

    Private Const EVENT_ID_COL As Integer = 9
    Private Const EVENT_NAME_COL As Integer = 1
    Private Const ACCOUNT_ID_COL As Integer = 14
    Private Const USER_COL As Integer = 13

    Private Const VIEW_ERROR As Boolean = False
    Private Const EVENT_DATA As Integer = 0
    Private Const REPORT_DATA As Integer = 1

    Private Const SPEED_MIN = 2.0

    ''' <summary>
    ''' Each normal size has a minimum exactly 300 pixels smaller, for example 1140 and 840, or 480
    ''' and 180, so every pair shrinks by the same amount.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 1140
    Private Const FORM_WIDTH_MIN As Integer = 840
    Private Const FORM_HEIGHT As Integer = 580
    Private Const FORM_HEIGHT_MIN As Integer = 280
    Private Const TABCONTROL1_HEIGHT As Integer = 480
    Private Const TABCONTROL1_HEIGHT_MIN As Integer = 180
    Private Const TABCONTROL1_TABLES_HEIGHT As Integer = 422
    Private Const TABCONTROL1_TABLES_HEIGHT_MIN As Integer = 122

    Private Const TABCONTROL_DETAL_HEIGHT As Integer = 480
    Private Const TABCONTROL_DETAL_HEIGHT_MIN As Integer = 180
    Private Const TABCONTROL_DETAL_WIDTH As Integer = 512
    Private Const TABCONTROL_DETAL_WIDTH_MIN As Integer = 212
    Private Const TABCONTROL_DETAL_TABLES_HEIGHT As Integer = 400
    Private Const TABCONTROL_DETAL_TABLES_HEIGHT_MIN As Integer = 100
    Private Const TABCONTROL_DETAL_TABLES_WIDTH As Integer = 500
    Private Const TABCONTROL_DETAL_TABLES_WIDTH_MIN As Integer = 200
    Private Const TABCONTROL_DETAL_BROWSER_HEIGHT As Integer = 417
    Private Const TABCONTROL_DETAL_BROWSER_HEIGHT_MIN As Integer = 117
    Private Const TABCONTROL_DETAL_BROWSER_WIDTH As Integer = 500
    Private Const TABCONTROL_DETAL_BROWSER_WIDTH_MIN As Integer = 200
    Private Const MAP_WIDTH As Integer = 460
    Private Const MAP_HEIGHT As Integer = 384

    ''' <summary>
    ''' Horizontal position of the detail tabs: 612 in the normal layout, 4 in the minimal one.
    ''' </summary>
    Private Const TABCONTROL_DETAL_X_NORMAL As Integer = 612
    Private Const TABCONTROL_DETAL_X_MIN As Integer = 4

    Private Const TABCONTROL_DETAL_Y As Integer = 57

    Public button_color As Color
    Public color_attention As Color
    Public account_refresh As Boolean
    Public object_refresh As Boolean
    Public color_refresh As Boolean
    Public autoreplace_refresh As Boolean
    Public notification_refresh As Boolean
    Public admin_refresh As Boolean
    Public nariad_refresh As Boolean
    ''' <summary>
    ''' True for the whole of Load and cleared only after its last step, so handlers fired by
    ''' selections made during startup can tell they are part of it.
    ''' </summary>
    Public startup As Boolean
    Public collected_data_first As Boolean
    Public from_date, to_date As String
    Private script As String
    Public user_profile As user_profile_str
    Private bw_probeg As BackgroundWorker
    Private FlNm As String

    Private components As System.ComponentModel.IContainer
    Friend WithEvents ComboBox_notification_sensor_id As ComboBox
    Friend WithEvents ComboBox_notification_device_code As ComboBox
    Friend WithEvents Label_detail As Label
    Friend WithEvents CheckBox_without_notification As CheckBox
    Friend WithEvents LinkLabel_payment As LinkLabel
    Friend WithEvents Button_invoice As Button
    Friend WithEvents TextBox_amount As TextBox
    Friend WithEvents ComboBox_payment_type As ComboBox
    Friend WithEvents ComboBox_gui_lang As ComboBox
    Friend WithEvents ПомощьToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CheckBox_big_map As CheckBox
    Friend WithEvents CheckBox_traffic As CheckBox
    Friend WithEvents CheckBox_wide As CheckBox
    Friend WithEvents ComboBox_object_device_code As ComboBox
    Friend WithEvents ComboBox_report_object_device_code_list As ComboBox
    Friend WithEvents Button_finanse_report As Button
    Friend WithEvents ComboBox_object_group As ComboBox
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents ComboBox_report_sensor_id As ComboBox
    Friend WithEvents ComboBox_report_sensor As ComboBox
    Friend WithEvents TextBoxBalanceNotice As TextBox
    Friend WithEvents RichTextBox1 As RichTextBox
    Friend WithEvents TabPage_supervisor2 As TabPage
    Friend WithEvents WebView21 As Microsoft.Web.WebView2.WinForms.WebView2

    'Запуск: настройки из реестра, авторизация, загрузка данных учетной записи
    Private Sub Form_main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Raised before anything else, so every event triggered further down sees it set.
        startup = True
        ' GetValue gives Nothing for a missing value, and also while the key itself is missing
        ' (first run), so If supplies the default.
        db_server = If(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "db_server", Nothing), db_server_default)
        db_port = If(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "db_port", Nothing), db_port_default)
        data_base_name = If(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "data_base_name", Nothing), data_base_name_default)
        db_user_name = If(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "db_user_name", Nothing), db_user_name_default)
        db_user_password = If(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "db_user_password", Nothing), db_user_password_default)
        url_server = If(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & MY_REGISTRY_SUBKEY, "url_server", Nothing), url_server_default)
        button_color = Button_object_save.BackColor
        color_attention = Color.Red

        ' Created without a connection string; open_connect_file and connect_to_db run afterwards
        ' with this object already in place.
        conn = New MySqlConnection
        open_connect_file()
        ' Modal, so execution waits here until the login window closes.
        LoginForm1.ShowDialog()
        connect_to_db()

        Dim account_exist As Boolean = False
        Try
            ' Both values go in as parameters, so their text is never spliced into the SQL, and
            ' they must already hold values when this runs. Only the first matching row is read.
            Dim command As New MySqlCommand("SELECT account_id, account, price_per_sms, credit FROM accounts WHERE account=@account AND account_password=@account_password", conn)
            command.Parameters.AddWithValue("@account", db_account_name)
            command.Parameters.AddWithValue("@account_password", db_account_password)
            Using table As MySqlDataReader = command.ExecuteReader()
                If table.Read() Then
                    account_exist = True
                    account_id = table.GetInt32(0)
                    account_name = table.GetString(1)
                    price_per_sms = table.GetDouble(2)
                    credit = table.GetDouble(3)
                End If
            End Using
        Catch ex As Exception
            ' After an error the flag stays False, so the program takes the same exit as for a
            ' wrong login.
            MsgBox(ex.Message)
        End Try
        ' Reached for both a wrong name/password and a failed query.
        If Not account_exist Then
            If gui_lang = "UA" Then MsgBox("Невірний обліковий запис або пароль")
            If gui_lang = "RU" Then MsgBox("Неверная учетная запись или пароль")
            If gui_lang = "EN" Then MsgBox("Invalid account or password")
            If Not conn Is Nothing Then conn.Close()
            ' End follows at once and ends the process, so nothing after this block runs for a
            ' rejected login.
            Me.Close()
            End
        End If

        ' These steps run in a fixed order after a successful login: profile, map template, map
        ' type, object data, then balance.
        user_profile_refresh(True)
        google_map_template()
        ' Selects the first map type by default.
        ComboBox_map_type.SelectedIndex = 0
        load_object_data()
        calc_current_balance()
        ' The language choice relabels the window, fills the report, map and sum lists and builds
        ' the object lists from the objects grid.
        If gui_lang = "UA" Then ComboBox_gui_lang.SelectedIndex = 0
        If gui_lang = "EN" Then ComboBox_gui_lang.SelectedIndex = 1
        If gui_lang = "RU" Then ComboBox_gui_lang.SelectedIndex = 2
        ' Calls the refresh handler directly, as if the button were pressed, so the first view is
        ' filled without user action.
        Button_refresh_Click(Me, EventArgs.Empty)
        ' Lowered only here, after the refresh, so later selections are treated as user actions.
        startup = False
    End Sub
End Class
