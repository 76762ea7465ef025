Partial Class Form_main
    Inherits System.Windows.Forms.Form

    'NOTE: THE FOLLOWING PROCEDURE IS REQUIRED BY THE WINDOWS FORM DESIGNER
    'IT CAN BE MODIFIED USING THE WINDOWS FORM DESIGNER.  
    'DO NOT MODIFY IT USING THE CODE EDITOR.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_main))
        Me.Button_refresh = New System.Windows.Forms.Button()
        Me.DateTimePicker_from = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePicker_to = New System.Windows.Forms.DateTimePicker()
        Me.CheckBox_auto_refresh = New System.Windows.Forms.CheckBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage_event = New System.Windows.Forms.TabPage()
        Me.ComboBox_object_group = New System.Windows.Forms.ComboBox()
        Me.ComboBox_object_device_code = New System.Windows.Forms.ComboBox()
        Me.CheckBox_without_notification = New System.Windows.Forms.CheckBox()
        Me.CheckBox_collected_text_modify = New System.Windows.Forms.CheckBox()
        Me.CheckBox_collected_color_modify = New System.Windows.Forms.CheckBox()
        Me.CheckBox_last_event = New System.Windows.Forms.CheckBox()
        Me.ComboBox_object = New System.Windows.Forms.ComboBox()
        Me.CheckBox_without_period_event = New System.Windows.Forms.CheckBox()
        Me.DataGridView_collected_data = New System.Windows.Forms.DataGridView()
        Me.TabPage_device = New System.Windows.Forms.TabPage()
        Me.Button_object_save = New System.Windows.Forms.Button()
        Me.DataGridView_objects_data = New System.Windows.Forms.DataGridView()
        Me.TabPage_nariad = New System.Windows.Forms.TabPage()
        Me.Button_nariad_save = New System.Windows.Forms.Button()
        Me.DataGridView_nariad_data = New System.Windows.Forms.DataGridView()
        Me.TabPage_report = New System.Windows.Forms.TabPage()
        Me.ComboBox_report_sensor_id = New System.Windows.Forms.ComboBox()
        Me.ComboBox_report_sensor = New System.Windows.Forms.ComboBox()
        Me.ComboBox_report_object_device_code_list = New System.Windows.Forms.ComboBox()
        Me.DataGridView_report = New System.Windows.Forms.DataGridView()
        Me.Button_do_report = New System.Windows.Forms.Button()
        Me.ComboBox_report_object_list = New System.Windows.Forms.ComboBox()
        Me.ComboBox_report_type = New System.Windows.Forms.ComboBox()
        Me.TabPage_nitification = New System.Windows.Forms.TabPage()
        Me.ComboBox_notification_sensor_id = New System.Windows.Forms.ComboBox()
        Me.ComboBox_notification_device_code = New System.Windows.Forms.ComboBox()
        Me.Button_add_notification = New System.Windows.Forms.Button()
        Me.ComboBox_notification_sensor = New System.Windows.Forms.ComboBox()
        Me.ComboBox_notification_object = New System.Windows.Forms.ComboBox()
        Me.Button_notification_save = New System.Windows.Forms.Button()
        Me.DataGridView_notification = New System.Windows.Forms.DataGridView()
        Me.TabPage_export = New System.Windows.Forms.TabPage()
        Me.CheckBox_export_balance = New System.Windows.Forms.CheckBox()
        Me.CheckBox_export_graph = New System.Windows.Forms.CheckBox()
        Me.CheckBox_export_report = New System.Windows.Forms.CheckBox()
        Me.CheckBox_export_event = New System.Windows.Forms.CheckBox()
        Me.Button_export_to_exel = New System.Windows.Forms.Button()
        Me.TabPage_admin = New System.Windows.Forms.TabPage()
        Me.Button_admin_save = New System.Windows.Forms.Button()
        Me.DataGridView_admin = New System.Windows.Forms.DataGridView()
        Me.TabPage_color = New System.Windows.Forms.TabPage()
        Me.Button_color_save = New System.Windows.Forms.Button()
        Me.DataGridView_text_color = New System.Windows.Forms.DataGridView()
        Me.TabPage_text = New System.Windows.Forms.TabPage()
        Me.Button_autoreplace_save = New System.Windows.Forms.Button()
        Me.DataGridView_autoreplace = New System.Windows.Forms.DataGridView()
        Me.TabPage_balance = New System.Windows.Forms.TabPage()
        Me.ComboBox_payment_type = New System.Windows.Forms.ComboBox()
        Me.TextBox_amount = New System.Windows.Forms.TextBox()
        Me.Button_invoice = New System.Windows.Forms.Button()
        Me.LinkLabel_payment = New System.Windows.Forms.LinkLabel()
        Me.Button_balance_query = New System.Windows.Forms.Button()
        Me.DataGridView_balance = New System.Windows.Forms.DataGridView()
        Me.TabPage_supervisor = New System.Windows.Forms.TabPage()
        Me.TextBox_account = New System.Windows.Forms.TextBox()
        Me.Button_add_account = New System.Windows.Forms.Button()
        Me.DataGridView_accounts = New System.Windows.Forms.DataGridView()
        Me.Button_account_save = New System.Windows.Forms.Button()
        Me.TabPage_supervisor2 = New System.Windows.Forms.TabPage()
        Me.Button_finanse_report = New System.Windows.Forms.Button()
        Me.TextBoxBalanceNotice = New System.Windows.Forms.TextBox()
        Me.DataGridView_device_account = New System.Windows.Forms.DataGridView()
        Me.Button_add_sum = New System.Windows.Forms.Button()
        Me.ComboBox_accounts = New System.Windows.Forms.ComboBox()
        Me.TextBox_sum = New System.Windows.Forms.TextBox()
        Me.ComboBox_sum_type = New System.Windows.Forms.ComboBox()
        Me.Label_from = New System.Windows.Forms.Label()
        Me.Label_to = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ФайлToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menu_exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.НастройкиToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ОбъектыToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ОповещениеToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.АдминToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ЦветToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ТекстToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.СервисToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.СобытиеToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.НарядToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ОтчетыToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ЭкспортToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.КомандыToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.СправкаToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_About = New System.Windows.Forms.ToolStripMenuItem()
        Me.БалансToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ПомощьToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControl_detal = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label_detail = New System.Windows.Forms.Label()
        Me.DataGridView_object_detail = New System.Windows.Forms.DataGridView()
        Me.Label_object = New System.Windows.Forms.Label()
        Me.DataGridView_event_detals = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.CheckBox_wide = New System.Windows.Forms.CheckBox()
        Me.CheckBox_traffic = New System.Windows.Forms.CheckBox()
        Me.CheckBox_big_map = New System.Windows.Forms.CheckBox()
        Me.ComboBox_map_info = New System.Windows.Forms.ComboBox()
        Me.ComboBox_map_type = New System.Windows.Forms.ComboBox()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.Button_send = New System.Windows.Forms.Button()
        Me.Label_account = New System.Windows.Forms.Label()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.ComboBox_gui_lang = New System.Windows.Forms.ComboBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.WebView21 = New Microsoft.Web.WebView2.WinForms.WebView2()
        Me.TabControl1.SuspendLayout()
        Me.TabPage_event.SuspendLayout()
        CType(Me.DataGridView_collected_data, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_device.SuspendLayout()
        CType(Me.DataGridView_objects_data, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_nariad.SuspendLayout()
        CType(Me.DataGridView_nariad_data, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_report.SuspendLayout()
        CType(Me.DataGridView_report, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_nitification.SuspendLayout()
        CType(Me.DataGridView_notification, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_export.SuspendLayout()
        Me.TabPage_admin.SuspendLayout()
        CType(Me.DataGridView_admin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_color.SuspendLayout()
        CType(Me.DataGridView_text_color, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_text.SuspendLayout()
        CType(Me.DataGridView_autoreplace, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_balance.SuspendLayout()
        CType(Me.DataGridView_balance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_supervisor.SuspendLayout()
        CType(Me.DataGridView_accounts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_supervisor2.SuspendLayout()
        CType(Me.DataGridView_device_account, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.TabControl_detal.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.DataGridView_object_detail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView_event_detals, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.WebView21, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button_refresh
        '
        Me.Button_refresh.Location = New System.Drawing.Point(383, 24)
        Me.Button_refresh.Name = "Button_refresh"
        Me.Button_refresh.Size = New System.Drawing.Size(115, 27)
        Me.Button_refresh.TabIndex = 0
        Me.Button_refresh.Text = "Обновить данные"
        Me.Button_refresh.UseVisualStyleBackColor = True
        '
        'DateTimePicker_from
        '
        Me.DateTimePicker_from.CustomFormat = "yyyy-MM-dd HH:mm:ss"
        Me.DateTimePicker_from.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker_from.Location = New System.Drawing.Point(73, 27)
        Me.DateTimePicker_from.Name = "DateTimePicker_from"
        Me.DateTimePicker_from.Size = New System.Drawing.Size(137, 20)
        Me.DateTimePicker_from.TabIndex = 2
        '
        'DateTimePicker_to
        '
        Me.DateTimePicker_to.CustomFormat = "yyyy-MM-dd HH:mm:ss"
        Me.DateTimePicker_to.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker_to.Location = New System.Drawing.Point(241, 27)
        Me.DateTimePicker_to.Name = "DateTimePicker_to"
        Me.DateTimePicker_to.Size = New System.Drawing.Size(136, 20)
        Me.DateTimePicker_to.TabIndex = 4
        '
        'CheckBox_auto_refresh
        '
        Me.CheckBox_auto_refresh.AutoSize = True
        Me.CheckBox_auto_refresh.Location = New System.Drawing.Point(241, 9)
        Me.CheckBox_auto_refresh.Name = "CheckBox_auto_refresh"
        Me.CheckBox_auto_refresh.Size = New System.Drawing.Size(110, 17)
        Me.CheckBox_auto_refresh.TabIndex = 5
        Me.CheckBox_auto_refresh.Text = "Автообновление"
        Me.CheckBox_auto_refresh.UseVisualStyleBackColor = True
        Me.CheckBox_auto_refresh.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 10000
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage_event)
        Me.TabControl1.Controls.Add(Me.TabPage_device)
        Me.TabControl1.Controls.Add(Me.TabPage_nariad)
        Me.TabControl1.Controls.Add(Me.TabPage_report)
        Me.TabControl1.Controls.Add(Me.TabPage_nitification)
        Me.TabControl1.Controls.Add(Me.TabPage_export)
        Me.TabControl1.Controls.Add(Me.TabPage_admin)
        Me.TabControl1.Controls.Add(Me.TabPage_color)
        Me.TabControl1.Controls.Add(Me.TabPage_text)
        Me.TabControl1.Controls.Add(Me.TabPage_balance)
        Me.TabControl1.Controls.Add(Me.TabPage_supervisor)
        Me.TabControl1.Controls.Add(Me.TabPage_supervisor2)
        Me.TabControl1.Location = New System.Drawing.Point(3, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(600, 473)
        Me.TabControl1.TabIndex = 6
        '
        'TabPage_event
        '
        Me.TabPage_event.Controls.Add(Me.ComboBox_object_group)
        Me.TabPage_event.Controls.Add(Me.ComboBox_object_device_code)
        Me.TabPage_event.Controls.Add(Me.CheckBox_without_notification)
        Me.TabPage_event.Controls.Add(Me.CheckBox_collected_text_modify)
        Me.TabPage_event.Controls.Add(Me.CheckBox_collected_color_modify)
        Me.TabPage_event.Controls.Add(Me.CheckBox_last_event)
        Me.TabPage_event.Controls.Add(Me.ComboBox_object)
        Me.TabPage_event.Controls.Add(Me.CheckBox_without_period_event)
        Me.TabPage_event.Controls.Add(Me.DataGridView_collected_data)
        Me.TabPage_event.Controls.Add(Me.CheckBox_auto_refresh)
        Me.TabPage_event.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_event.Name = "TabPage_event"
        Me.TabPage_event.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_event.Size = New System.Drawing.Size(592, 447)
        Me.TabPage_event.TabIndex = 0
        Me.TabPage_event.Text = "Событие"
        Me.TabPage_event.UseVisualStyleBackColor = True
        '
        'ComboBox_object_group
        '
        Me.ComboBox_object_group.FormattingEnabled = True
        Me.ComboBox_object_group.Location = New System.Drawing.Point(3, 5)
        Me.ComboBox_object_group.Name = "ComboBox_object_group"
        Me.ComboBox_object_group.Size = New System.Drawing.Size(86, 21)
        Me.ComboBox_object_group.TabIndex = 13
        '
        'ComboBox_object_device_code
        '
        Me.ComboBox_object_device_code.FormattingEnabled = True
        Me.ComboBox_object_device_code.Location = New System.Drawing.Point(86, 5)
        Me.ComboBox_object_device_code.Name = "ComboBox_object_device_code"
        Me.ComboBox_object_device_code.Size = New System.Drawing.Size(13, 21)
        Me.ComboBox_object_device_code.TabIndex = 12
        Me.ComboBox_object_device_code.Visible = False
        '
        'CheckBox_without_notification
        '
        Me.CheckBox_without_notification.AutoSize = True
        Me.CheckBox_without_notification.Location = New System.Drawing.Point(472, 32)
        Me.CheckBox_without_notification.Name = "CheckBox_without_notification"
        Me.CheckBox_without_notification.Size = New System.Drawing.Size(111, 17)
        Me.CheckBox_without_notification.TabIndex = 11
        Me.CheckBox_without_notification.Text = "Без оповещений"
        Me.CheckBox_without_notification.UseVisualStyleBackColor = True
        '
        'CheckBox_collected_text_modify
        '
        Me.CheckBox_collected_text_modify.AutoSize = True
        Me.CheckBox_collected_text_modify.Location = New System.Drawing.Point(472, 9)
        Me.CheckBox_collected_text_modify.Name = "CheckBox_collected_text_modify"
        Me.CheckBox_collected_text_modify.Size = New System.Drawing.Size(114, 17)
        Me.CheckBox_collected_text_modify.TabIndex = 10
        Me.CheckBox_collected_text_modify.Text = "Применить текст"
        Me.CheckBox_collected_text_modify.UseVisualStyleBackColor = True
        '
        'CheckBox_collected_color_modify
        '
        Me.CheckBox_collected_color_modify.AutoSize = True
        Me.CheckBox_collected_color_modify.Location = New System.Drawing.Point(357, 9)
        Me.CheckBox_collected_color_modify.Name = "CheckBox_collected_color_modify"
        Me.CheckBox_collected_color_modify.Size = New System.Drawing.Size(109, 17)
        Me.CheckBox_collected_color_modify.TabIndex = 9
        Me.CheckBox_collected_color_modify.Text = "Применить цвет"
        Me.CheckBox_collected_color_modify.UseVisualStyleBackColor = True
        '
        'CheckBox_last_event
        '
        Me.CheckBox_last_event.AutoSize = True
        Me.CheckBox_last_event.Location = New System.Drawing.Point(241, 32)
        Me.CheckBox_last_event.Name = "CheckBox_last_event"
        Me.CheckBox_last_event.Size = New System.Drawing.Size(229, 17)
        Me.CheckBox_last_event.TabIndex = 8
        Me.CheckBox_last_event.Text = "Отображать только последнее событие"
        Me.CheckBox_last_event.UseVisualStyleBackColor = True
        '
        'ComboBox_object
        '
        Me.ComboBox_object.FormattingEnabled = True
        Me.ComboBox_object.Location = New System.Drawing.Point(102, 5)
        Me.ComboBox_object.Name = "ComboBox_object"
        Me.ComboBox_object.Size = New System.Drawing.Size(133, 21)
        Me.ComboBox_object.TabIndex = 7
        '
        'CheckBox_without_period_event
        '
        Me.CheckBox_without_period_event.AutoSize = True
        Me.CheckBox_without_period_event.Location = New System.Drawing.Point(6, 32)
        Me.CheckBox_without_period_event.Name = "CheckBox_without_period_event"
        Me.CheckBox_without_period_event.Size = New System.Drawing.Size(229, 17)
        Me.CheckBox_without_period_event.TabIndex = 6
        Me.CheckBox_without_period_event.Text = "Не отображать периодические события"
        Me.CheckBox_without_period_event.UseVisualStyleBackColor = True
        '
        'DataGridView_collected_data
        '
        Me.DataGridView_collected_data.AllowUserToAddRows = False
        Me.DataGridView_collected_data.AllowUserToDeleteRows = False
        Me.DataGridView_collected_data.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView_collected_data.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_collected_data.Location = New System.Drawing.Point(0, 55)
        Me.DataGridView_collected_data.Name = "DataGridView_collected_data"
        Me.DataGridView_collected_data.ReadOnly = True
        Me.DataGridView_collected_data.RowHeadersWidth = 60
        Me.DataGridView_collected_data.RowTemplate.ReadOnly = True
        Me.DataGridView_collected_data.Size = New System.Drawing.Size(590, 391)
        Me.DataGridView_collected_data.TabIndex = 4
        '
        'TabPage_device
        '
        Me.TabPage_device.Controls.Add(Me.Button_object_save)
        Me.TabPage_device.Controls.Add(Me.DataGridView_objects_data)
        Me.TabPage_device.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_device.Name = "TabPage_device"
        Me.TabPage_device.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_device.Size = New System.Drawing.Size(592, 447)
        Me.TabPage_device.TabIndex = 1
        Me.TabPage_device.Text = "Объект"
        Me.TabPage_device.UseVisualStyleBackColor = True
        '
        'Button_object_save
        '
        Me.Button_object_save.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_object_save.Location = New System.Drawing.Point(428, 3)
        Me.Button_object_save.Name = "Button_object_save"
        Me.Button_object_save.Size = New System.Drawing.Size(161, 25)
        Me.Button_object_save.TabIndex = 1
        Me.Button_object_save.Text = "Сохранить изменения"
        Me.Button_object_save.UseVisualStyleBackColor = True
        '
        'DataGridView_objects_data
        '
        Me.DataGridView_objects_data.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView_objects_data.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_objects_data.Location = New System.Drawing.Point(0, 32)
        Me.DataGridView_objects_data.Name = "DataGridView_objects_data"
        Me.DataGridView_objects_data.Size = New System.Drawing.Size(590, 414)
        Me.DataGridView_objects_data.TabIndex = 0
        '
        'TabPage_nariad
        '
        Me.TabPage_nariad.Controls.Add(Me.Button_nariad_save)
        Me.TabPage_nariad.Controls.Add(Me.DataGridView_nariad_data)
        Me.TabPage_nariad.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_nariad.Name = "TabPage_nariad"
        Me.TabPage_nariad.Size = New System.Drawing.Size(592, 447)
        Me.TabPage_nariad.TabIndex = 2
        Me.TabPage_nariad.Text = "Наряд"
        Me.TabPage_nariad.UseVisualStyleBackColor = True
        '
        'Button_nariad_save
        '
        Me.Button_nariad_save.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_nariad_save.Location = New System.Drawing.Point(428, 3)
        Me.Button_nariad_save.Name = "Button_nariad_save"
        Me.Button_nariad_save.Size = New System.Drawing.Size(161, 25)
        Me.Button_nariad_save.TabIndex = 2
        Me.Button_nariad_save.Text = "Сохранить изменения"
        Me.Button_nariad_save.UseVisualStyleBackColor = True
        '
        'DataGridView_nariad_data
        '
        Me.DataGridView_nariad_data.AllowUserToDeleteRows = False
        Me.DataGridView_nariad_data.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView_nariad_data.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_nariad_data.Location = New System.Drawing.Point(0, 32)
        Me.DataGridView_nariad_data.Name = "DataGridView_nariad_data"
        Me.DataGridView_nariad_data.Size = New System.Drawing.Size(590, 414)
        Me.DataGridView_nariad_data.TabIndex = 0
        '
        'TabPage_report
        '
        Me.TabPage_report.Controls.Add(Me.ComboBox_report_sensor_id)
        Me.TabPage_report.Controls.Add(Me.ComboBox_report_sensor)
        Me.TabPage_report.Controls.Add(Me.ComboBox_report_object_device_code_list)
        Me.TabPage_report.Controls.Add(Me.DataGridView_report)
        Me.TabPage_report.Controls.Add(Me.Button_do_report)
        Me.TabPage_report.Controls.Add(Me.ComboBox_report_object_list)
        Me.TabPage_report.Controls.Add(Me.ComboBox_report_type)
        Me.TabPage_report.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_report.Name = "TabPage_report"
        Me.TabPage_report.Size = New System.Drawing.Size(592, 447)
        Me.TabPage_report.TabIndex = 4
        Me.TabPage_report.Text = "Отчет"
        Me.TabPage_report.UseVisualStyleBackColor = True
        '
        'ComboBox_report_sensor_id
        '
        Me.ComboBox_report_sensor_id.FormattingEnabled = True
        Me.ComboBox_report_sensor_id.Location = New System.Drawing.Point(524, 34)
        Me.ComboBox_report_sensor_id.Name = "ComboBox_report_sensor_id"
        Me.ComboBox_report_sensor_id.Size = New System.Drawing.Size(32, 21)
        Me.ComboBox_report_sensor_id.TabIndex = 14
        Me.ComboBox_report_sensor_id.Visible = False
        '
        'ComboBox_report_sensor
        '
        Me.ComboBox_report_sensor.FormattingEnabled = True
        Me.ComboBox_report_sensor.Location = New System.Drawing.Point(263, 5)
        Me.ComboBox_report_sensor.Name = "ComboBox_report_sensor"
        Me.ComboBox_report_sensor.Size = New System.Drawing.Size(163, 21)
        Me.ComboBox_report_sensor.TabIndex = 13
        Me.ComboBox_report_sensor.Visible = False
        '
        'ComboBox_report_object_device_code_list
        '
        Me.ComboBox_report_object_device_code_list.FormattingEnabled = True
        Me.ComboBox_report_object_device_code_list.Location = New System.Drawing.Point(562, 34)
        Me.ComboBox_report_object_device_code_list.Name = "ComboBox_report_object_device_code_list"
        Me.ComboBox_report_object_device_code_list.Size = New System.Drawing.Size(27, 21)
        Me.ComboBox_report_object_device_code_list.TabIndex = 12
        Me.ComboBox_report_object_device_code_list.Visible = False
        '
        'DataGridView_report
        '
        Me.DataGridView_report.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView_report.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_report.Location = New System.Drawing.Point(0, 32)
        Me.DataGridView_report.Name = "DataGridView_report"
        Me.DataGridView_report.ReadOnly = True
        Me.DataGridView_report.Size = New System.Drawing.Size(590, 414)
        Me.DataGridView_report.TabIndex = 11
        '
        'Button_do_report
        '
        Me.Button_do_report.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_do_report.Location = New System.Drawing.Point(432, 2)
        Me.Button_do_report.Name = "Button_do_report"
        Me.Button_do_report.Size = New System.Drawing.Size(157, 25)
        Me.Button_do_report.TabIndex = 10
        Me.Button_do_report.Text = "Сформировать отчет"
        Me.Button_do_report.UseVisualStyleBackColor = True
        '
        'ComboBox_report_object_list
        '
        Me.ComboBox_report_object_list.FormattingEnabled = True
        Me.ComboBox_report_object_list.Location = New System.Drawing.Point(139, 5)
        Me.ComboBox_report_object_list.Name = "ComboBox_report_object_list"
        Me.ComboBox_report_object_list.Size = New System.Drawing.Size(118, 21)
        Me.ComboBox_report_object_list.TabIndex = 9
        '
        'ComboBox_report_type
        '
        Me.ComboBox_report_type.FormattingEnabled = True
        Me.ComboBox_report_type.Items.AddRange(New Object() {"Пробег", "Стоянка/Движение", "Данные"})
        Me.ComboBox_report_type.Location = New System.Drawing.Point(4, 5)
        Me.ComboBox_report_type.Name = "ComboBox_report_type"
        Me.ComboBox_report_type.Size = New System.Drawing.Size(129, 21)
        Me.ComboBox_report_type.TabIndex = 8
        '
        'TabPage_nitification
        '
        Me.TabPage_nitification.Controls.Add(Me.ComboBox_notification_sensor_id)
        Me.TabPage_nitification.Controls.Add(Me.ComboBox_notification_device_code)
        Me.TabPage_nitification.Controls.Add(Me.Button_add_notification)
        Me.TabPage_nitification.Controls.Add(Me.ComboBox_notification_sensor)
        Me.TabPage_nitification.Controls.Add(Me.ComboBox_notification_object)
        Me.TabPage_nitification.Controls.Add(Me.Button_notification_save)
        Me.TabPage_nitification.Controls.Add(Me.DataGridView_notification)
        Me.TabPage_nitification.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_nitification.Name = "TabPage_nitification"
        Me.TabPage_nitification.Size = New System.Drawing.Size(592, 447)
        Me.TabPage_nitification.TabIndex = 11
        Me.TabPage_nitification.Text = "Оповещение"
        Me.TabPage_nitification.UseVisualStyleBackColor = True
        '
        'ComboBox_notification_sensor_id
        '
        Me.ComboBox_notification_sensor_id.FormattingEnabled = True
        Me.ComboBox_notification_sensor_id.Location = New System.Drawing.Point(116, 4)
        Me.ComboBox_notification_sensor_id.Name = "ComboBox_notification_sensor_id"
        Me.ComboBox_notification_sensor_id.Size = New System.Drawing.Size(107, 21)
        Me.ComboBox_notification_sensor_id.TabIndex = 12
        Me.ComboBox_notification_sensor_id.Visible = False
        '
        'ComboBox_notification_device_code
        '
        Me.ComboBox_notification_device_code.FormattingEnabled = True
        Me.ComboBox_notification_device_code.Location = New System.Drawing.Point(4, 4)
        Me.ComboBox_notification_device_code.Name = "ComboBox_notification_device_code"
        Me.ComboBox_notification_device_code.Size = New System.Drawing.Size(106, 21)
        Me.ComboBox_notification_device_code.TabIndex = 11
        Me.ComboBox_notification_device_code.Visible = False
        '
        'Button_add_notification
        '
        Me.Button_add_notification.Location = New System.Drawing.Point(354, 3)
        Me.Button_add_notification.Name = "Button_add_notification"
        Me.Button_add_notification.Size = New System.Drawing.Size(68, 25)
        Me.Button_add_notification.TabIndex = 10
        Me.Button_add_notification.Text = "Добавить"
        Me.Button_add_notification.UseVisualStyleBackColor = True
        '
        'ComboBox_notification_sensor
        '
        Me.ComboBox_notification_sensor.FormattingEnabled = True
        Me.ComboBox_notification_sensor.Location = New System.Drawing.Point(150, 4)
        Me.ComboBox_notification_sensor.Name = "ComboBox_notification_sensor"
        Me.ComboBox_notification_sensor.Size = New System.Drawing.Size(198, 21)
        Me.ComboBox_notification_sensor.TabIndex = 9
        '
        'ComboBox_notification_object
        '
        Me.ComboBox_notification_object.FormattingEnabled = True
        Me.ComboBox_notification_object.Location = New System.Drawing.Point(4, 4)
        Me.ComboBox_notification_object.Name = "ComboBox_notification_object"
        Me.ComboBox_notification_object.Size = New System.Drawing.Size(140, 21)
        Me.ComboBox_notification_object.TabIndex = 8
        '
        'Button_notification_save
        '
        Me.Button_notification_save.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_notification_save.Location = New System.Drawing.Point(428, 3)
        Me.Button_notification_save.Name = "Button_notification_save"
        Me.Button_notification_save.Size = New System.Drawing.Size(161, 25)
        Me.Button_notification_save.TabIndex = 7
        Me.Button_notification_save.Text = "Сохранить изменения"
        Me.Button_notification_save.UseVisualStyleBackColor = True
        '
        'DataGridView_notification
        '
        Me.DataGridView_notification.AllowUserToAddRows = False
        Me.DataGridView_notification.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView_notification.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_notification.Location = New System.Drawing.Point(0, 32)
        Me.DataGridView_notification.Name = "DataGridView_notification"
        Me.DataGridView_notification.Size = New System.Drawing.Size(590, 414)
        Me.DataGridView_notification.TabIndex = 6
        '
        'TabPage_export
        '
        Me.TabPage_export.Controls.Add(Me.CheckBox_export_balance)
        Me.TabPage_export.Controls.Add(Me.CheckBox_export_graph)
        Me.TabPage_export.Controls.Add(Me.CheckBox_export_report)
        Me.TabPage_export.Controls.Add(Me.CheckBox_export_event)
        Me.TabPage_export.Controls.Add(Me.Button_export_to_exel)
        Me.TabPage_export.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_export.Name = "TabPage_export"
        Me.TabPage_export.Size = New System.Drawing.Size(592, 447)
        Me.TabPage_export.TabIndex = 6
        Me.TabPage_export.Text = "Экспорт"
        Me.TabPage_export.UseVisualStyleBackColor = True
        '
        'CheckBox_export_balance
        '
        Me.CheckBox_export_balance.AutoSize = True
        Me.CheckBox_export_balance.Checked = True
        Me.CheckBox_export_balance.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_export_balance.Location = New System.Drawing.Point(8, 105)
        Me.CheckBox_export_balance.Name = "CheckBox_export_balance"
        Me.CheckBox_export_balance.Size = New System.Drawing.Size(63, 17)
        Me.CheckBox_export_balance.TabIndex = 20
        Me.CheckBox_export_balance.Text = "Баланс"
        Me.CheckBox_export_balance.UseVisualStyleBackColor = True
        '
        'CheckBox_export_graph
        '
        Me.CheckBox_export_graph.AutoSize = True
        Me.CheckBox_export_graph.Checked = True
        Me.CheckBox_export_graph.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_export_graph.Location = New System.Drawing.Point(8, 82)
        Me.CheckBox_export_graph.Name = "CheckBox_export_graph"
        Me.CheckBox_export_graph.Size = New System.Drawing.Size(113, 17)
        Me.CheckBox_export_graph.TabIndex = 19
        Me.CheckBox_export_graph.Text = "Данные графика"
        Me.CheckBox_export_graph.UseVisualStyleBackColor = True
        '
        'CheckBox_export_report
        '
        Me.CheckBox_export_report.AutoSize = True
        Me.CheckBox_export_report.Checked = True
        Me.CheckBox_export_report.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_export_report.Location = New System.Drawing.Point(8, 59)
        Me.CheckBox_export_report.Name = "CheckBox_export_report"
        Me.CheckBox_export_report.Size = New System.Drawing.Size(55, 17)
        Me.CheckBox_export_report.TabIndex = 18
        Me.CheckBox_export_report.Text = "Отчет"
        Me.CheckBox_export_report.UseVisualStyleBackColor = True
        '
        'CheckBox_export_event
        '
        Me.CheckBox_export_event.AutoSize = True
        Me.CheckBox_export_event.Checked = True
        Me.CheckBox_export_event.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_export_event.Location = New System.Drawing.Point(8, 36)
        Me.CheckBox_export_event.Name = "CheckBox_export_event"
        Me.CheckBox_export_event.Size = New System.Drawing.Size(70, 17)
        Me.CheckBox_export_event.TabIndex = 17
        Me.CheckBox_export_event.Text = "События"
        Me.CheckBox_export_event.UseVisualStyleBackColor = True
        '
        'Button_export_to_exel
        '
        Me.Button_export_to_exel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_export_to_exel.Location = New System.Drawing.Point(428, 3)
        Me.Button_export_to_exel.Name = "Button_export_to_exel"
        Me.Button_export_to_exel.Size = New System.Drawing.Size(161, 25)
        Me.Button_export_to_exel.TabIndex = 15
        Me.Button_export_to_exel.Text = "Экспорт в Excel"
        Me.Button_export_to_exel.UseVisualStyleBackColor = True
        '
        'TabPage_admin
        '
        Me.TabPage_admin.Controls.Add(Me.Button_admin_save)
        Me.TabPage_admin.Controls.Add(Me.DataGridView_admin)
        Me.TabPage_admin.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_admin.Name = "TabPage_admin"
        Me.TabPage_admin.Size = New System.Drawing.Size(592, 447)
        Me.TabPage_admin.TabIndex = 3
        Me.TabPage_admin.Text = "Админ"
        Me.TabPage_admin.UseVisualStyleBackColor = True
        '
        'Button_admin_save
        '
        Me.Button_admin_save.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_admin_save.Location = New System.Drawing.Point(428, 3)
        Me.Button_admin_save.Name = "Button_admin_save"
        Me.Button_admin_save.Size = New System.Drawing.Size(161, 25)
        Me.Button_admin_save.TabIndex = 2
        Me.Button_admin_save.Text = "Сохранить изменения"
        Me.Button_admin_save.UseVisualStyleBackColor = True
        '
        'DataGridView_admin
        '
        Me.DataGridView_admin.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView_admin.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_admin.Location = New System.Drawing.Point(0, 32)
        Me.DataGridView_admin.Name = "DataGridView_admin"
        Me.DataGridView_admin.Size = New System.Drawing.Size(590, 414)
        Me.DataGridView_admin.TabIndex = 1
        '
        'TabPage_color
        '
        Me.TabPage_color.Controls.Add(Me.Button_color_save)
        Me.TabPage_color.Controls.Add(Me.DataGridView_text_color)
        Me.TabPage_color.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_color.Name = "TabPage_color"
        Me.TabPage_color.Size = New System.Drawing.Size(592, 447)
        Me.TabPage_color.TabIndex = 7
        Me.TabPage_color.Text = "Цвет"
        Me.TabPage_color.UseVisualStyleBackColor = True
        '
        'Button_color_save
        '
        Me.Button_color_save.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_color_save.Location = New System.Drawing.Point(428, 3)
        Me.Button_color_save.Name = "Button_color_save"
        Me.Button_color_save.Size = New System.Drawing.Size(161, 25)
        Me.Button_color_save.TabIndex = 5
        Me.Button_color_save.Text = "Сохранить изменения"
        Me.Button_color_save.UseVisualStyleBackColor = True
        '
        'DataGridView_text_color
        '
        Me.DataGridView_text_color.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView_text_color.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_text_color.Location = New System.Drawing.Point(0, 32)
        Me.DataGridView_text_color.Name = "DataGridView_text_color"
        Me.DataGridView_text_color.Size = New System.Drawing.Size(590, 414)
        Me.DataGridView_text_color.TabIndex = 4
        '
        'TabPage_text
        '
        Me.TabPage_text.Controls.Add(Me.Button_autoreplace_save)
        Me.TabPage_text.Controls.Add(Me.DataGridView_autoreplace)
        Me.TabPage_text.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_text.Name = "TabPage_text"
        Me.TabPage_text.Size = New System.Drawing.Size(592, 447)
        Me.TabPage_text.TabIndex = 8
        Me.TabPage_text.Text = "Текст"
        Me.TabPage_text.UseVisualStyleBackColor = True
        '
        'Button_autoreplace_save
        '
        Me.Button_autoreplace_save.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_autoreplace_save.Location = New System.Drawing.Point(428, 3)
        Me.Button_autoreplace_save.Name = "Button_autoreplace_save"
        Me.Button_autoreplace_save.Size = New System.Drawing.Size(161, 25)
        Me.Button_autoreplace_save.TabIndex = 7
        Me.Button_autoreplace_save.Text = "Сохранить изменения"
        Me.Button_autoreplace_save.UseVisualStyleBackColor = True
        '
        'DataGridView_autoreplace
        '
        Me.DataGridView_autoreplace.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView_autoreplace.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_autoreplace.Location = New System.Drawing.Point(0, 32)
        Me.DataGridView_autoreplace.Name = "DataGridView_autoreplace"
        Me.DataGridView_autoreplace.Size = New System.Drawing.Size(590, 414)
        Me.DataGridView_autoreplace.TabIndex = 6
        '
        'TabPage_balance
        '
        Me.TabPage_balance.Controls.Add(Me.ComboBox_payment_type)
        Me.TabPage_balance.Controls.Add(Me.TextBox_amount)
        Me.TabPage_balance.Controls.Add(Me.Button_invoice)
        Me.TabPage_balance.Controls.Add(Me.LinkLabel_payment)
        Me.TabPage_balance.Controls.Add(Me.Button_balance_query)
        Me.TabPage_balance.Controls.Add(Me.DataGridView_balance)
        Me.TabPage_balance.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_balance.Name = "TabPage_balance"
        Me.TabPage_balance.Size = New System.Drawing.Size(592, 447)
        Me.TabPage_balance.TabIndex = 9
        Me.TabPage_balance.Text = "Баланс"
        Me.TabPage_balance.UseVisualStyleBackColor = True
        '
        'ComboBox_payment_type
        '
        Me.ComboBox_payment_type.FormattingEnabled = True
        Me.ComboBox_payment_type.Items.AddRange(New Object() {"Wallet One", "Interkassa", "liqpay"})
        Me.ComboBox_payment_type.Location = New System.Drawing.Point(3, 6)
        Me.ComboBox_payment_type.Name = "ComboBox_payment_type"
        Me.ComboBox_payment_type.Size = New System.Drawing.Size(116, 21)
        Me.ComboBox_payment_type.TabIndex = 18
        '
        'TextBox_amount
        '
        Me.TextBox_amount.Location = New System.Drawing.Point(371, 6)
        Me.TextBox_amount.Name = "TextBox_amount"
        Me.TextBox_amount.Size = New System.Drawing.Size(51, 20)
        Me.TextBox_amount.TabIndex = 17
        Me.TextBox_amount.Text = "30"
        '
        'Button_invoice
        '
        Me.Button_invoice.Location = New System.Drawing.Point(125, 3)
        Me.Button_invoice.Name = "Button_invoice"
        Me.Button_invoice.Size = New System.Drawing.Size(240, 25)
        Me.Button_invoice.TabIndex = 16
        Me.Button_invoice.Text = "ПОПОЛНИТЬ БАЛАНС на сумму, гривен -->"
        Me.Button_invoice.UseVisualStyleBackColor = True
        '
        'LinkLabel_payment
        '
        Me.LinkLabel_payment.AutoSize = True
        Me.LinkLabel_payment.Location = New System.Drawing.Point(0, 20)
        Me.LinkLabel_payment.Name = "LinkLabel_payment"
        Me.LinkLabel_payment.Size = New System.Drawing.Size(221, 13)
        Me.LinkLabel_payment.TabIndex = 15
        Me.LinkLabel_payment.TabStop = True
        Me.LinkLabel_payment.Text = "ПОПОЛНИТЬ БАЛАНС на сумму , гривен:"
        Me.LinkLabel_payment.Visible = False
        '
        'Button_balance_query
        '
        Me.Button_balance_query.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_balance_query.Location = New System.Drawing.Point(428, 3)
        Me.Button_balance_query.Name = "Button_balance_query"
        Me.Button_balance_query.Size = New System.Drawing.Size(161, 25)
        Me.Button_balance_query.TabIndex = 4
        Me.Button_balance_query.Text = "Обновить баланс"
        Me.Button_balance_query.UseVisualStyleBackColor = True
        Me.Button_balance_query.Visible = False
        '
        'DataGridView_balance
        '
        Me.DataGridView_balance.AllowUserToAddRows = False
        Me.DataGridView_balance.AllowUserToDeleteRows = False
        Me.DataGridView_balance.AllowUserToOrderColumns = True
        Me.DataGridView_balance.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView_balance.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_balance.Location = New System.Drawing.Point(0, 32)
        Me.DataGridView_balance.Name = "DataGridView_balance"
        Me.DataGridView_balance.ReadOnly = True
        Me.DataGridView_balance.Size = New System.Drawing.Size(590, 414)
        Me.DataGridView_balance.TabIndex = 3
        '
        'TabPage_supervisor
        '
        Me.TabPage_supervisor.Controls.Add(Me.TextBox_account)
        Me.TabPage_supervisor.Controls.Add(Me.Button_add_account)
        Me.TabPage_supervisor.Controls.Add(Me.DataGridView_accounts)
        Me.TabPage_supervisor.Controls.Add(Me.Button_account_save)
        Me.TabPage_supervisor.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_supervisor.Name = "TabPage_supervisor"
        Me.TabPage_supervisor.Size = New System.Drawing.Size(592, 447)
        Me.TabPage_supervisor.TabIndex = 10
        Me.TabPage_supervisor.UseVisualStyleBackColor = True
        '
        'TextBox_account
        '
        Me.TextBox_account.Location = New System.Drawing.Point(4, 9)
        Me.TextBox_account.Name = "TextBox_account"
        Me.TextBox_account.Size = New System.Drawing.Size(104, 20)
        Me.TextBox_account.TabIndex = 13
        Me.TextBox_account.Visible = False
        '
        'Button_add_account
        '
        Me.Button_add_account.Location = New System.Drawing.Point(114, 7)
        Me.Button_add_account.Name = "Button_add_account"
        Me.Button_add_account.Size = New System.Drawing.Size(163, 23)
        Me.Button_add_account.TabIndex = 12
        Me.Button_add_account.Text = "<-- Создать учетную запись"
        Me.Button_add_account.UseVisualStyleBackColor = True
        Me.Button_add_account.Visible = False
        '
        'DataGridView_accounts
        '
        Me.DataGridView_accounts.AllowUserToDeleteRows = False
        Me.DataGridView_accounts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView_accounts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_accounts.Location = New System.Drawing.Point(0, 32)
        Me.DataGridView_accounts.Name = "DataGridView_accounts"
        Me.DataGridView_accounts.ReadOnly = True
        Me.DataGridView_accounts.Size = New System.Drawing.Size(590, 414)
        Me.DataGridView_accounts.TabIndex = 3
        '
        'Button_account_save
        '
        Me.Button_account_save.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_account_save.Location = New System.Drawing.Point(428, 3)
        Me.Button_account_save.Name = "Button_account_save"
        Me.Button_account_save.Size = New System.Drawing.Size(161, 25)
        Me.Button_account_save.TabIndex = 2
        Me.Button_account_save.Text = "Сохранить изменения"
        Me.Button_account_save.UseVisualStyleBackColor = True
        '
        'TabPage_supervisor2
        '
        Me.TabPage_supervisor2.Controls.Add(Me.Button_finanse_report)
        Me.TabPage_supervisor2.Controls.Add(Me.TextBoxBalanceNotice)
        Me.TabPage_supervisor2.Controls.Add(Me.DataGridView_device_account)
        Me.TabPage_supervisor2.Controls.Add(Me.Button_add_sum)
        Me.TabPage_supervisor2.Controls.Add(Me.ComboBox_accounts)
        Me.TabPage_supervisor2.Controls.Add(Me.TextBox_sum)
        Me.TabPage_supervisor2.Controls.Add(Me.ComboBox_sum_type)
        Me.TabPage_supervisor2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_supervisor2.Name = "TabPage_supervisor2"
        Me.TabPage_supervisor2.Size = New System.Drawing.Size(592, 447)
        Me.TabPage_supervisor2.TabIndex = 12
        Me.TabPage_supervisor2.UseVisualStyleBackColor = True
        '
        'Button_finanse_report
        '
        Me.Button_finanse_report.Location = New System.Drawing.Point(409, 115)
        Me.Button_finanse_report.Name = "Button_finanse_report"
        Me.Button_finanse_report.Size = New System.Drawing.Size(180, 32)
        Me.Button_finanse_report.TabIndex = 15
        Me.Button_finanse_report.Text = "Финансовый отчет за период"
        Me.Button_finanse_report.UseVisualStyleBackColor = True
        '
        'TextBoxBalanceNotice
        '
        Me.TextBoxBalanceNotice.Location = New System.Drawing.Point(410, 62)
        Me.TextBoxBalanceNotice.Name = "TextBoxBalanceNotice"
        Me.TextBoxBalanceNotice.Size = New System.Drawing.Size(179, 20)
        Me.TextBoxBalanceNotice.TabIndex = 16
        Me.TextBoxBalanceNotice.Text = "примечание"
        '
        'DataGridView_device_account
        '
        Me.DataGridView_device_account.AllowUserToDeleteRows = False
        Me.DataGridView_device_account.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DataGridView_device_account.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_device_account.Location = New System.Drawing.Point(3, 8)
        Me.DataGridView_device_account.Name = "DataGridView_device_account"
        Me.DataGridView_device_account.ReadOnly = True
        Me.DataGridView_device_account.Size = New System.Drawing.Size(401, 433)
        Me.DataGridView_device_account.TabIndex = 4
        '
        'Button_add_sum
        '
        Me.Button_add_sum.Location = New System.Drawing.Point(462, 86)
        Me.Button_add_sum.Name = "Button_add_sum"
        Me.Button_add_sum.Size = New System.Drawing.Size(127, 23)
        Me.Button_add_sum.TabIndex = 9
        Me.Button_add_sum.Text = "<-- Применить сумму"
        Me.Button_add_sum.UseVisualStyleBackColor = True
        '
        'ComboBox_accounts
        '
        Me.ComboBox_accounts.FormattingEnabled = True
        Me.ComboBox_accounts.Location = New System.Drawing.Point(409, 8)
        Me.ComboBox_accounts.Name = "ComboBox_accounts"
        Me.ComboBox_accounts.Size = New System.Drawing.Size(180, 21)
        Me.ComboBox_accounts.TabIndex = 8
        '
        'TextBox_sum
        '
        Me.TextBox_sum.Location = New System.Drawing.Point(410, 88)
        Me.TextBox_sum.Name = "TextBox_sum"
        Me.TextBox_sum.Size = New System.Drawing.Size(47, 20)
        Me.TextBox_sum.TabIndex = 11
        Me.TextBox_sum.Text = "0"
        Me.TextBox_sum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ComboBox_sum_type
        '
        Me.ComboBox_sum_type.FormattingEnabled = True
        Me.ComboBox_sum_type.Items.AddRange(New Object() {"Пополнение", "Бонус", "Списание"})
        Me.ComboBox_sum_type.Location = New System.Drawing.Point(409, 35)
        Me.ComboBox_sum_type.Name = "ComboBox_sum_type"
        Me.ComboBox_sum_type.Size = New System.Drawing.Size(180, 21)
        Me.ComboBox_sum_type.TabIndex = 14
        '
        'Label_from
        '
        Me.Label_from.AutoSize = True
        Me.Label_from.Location = New System.Drawing.Point(13, 30)
        Me.Label_from.Name = "Label_from"
        Me.Label_from.Size = New System.Drawing.Size(54, 13)
        Me.Label_from.TabIndex = 8
        Me.Label_from.Text = "Период с"
        '
        'Label_to
        '
        Me.Label_to.AutoSize = True
        Me.Label_to.Location = New System.Drawing.Point(216, 28)
        Me.Label_to.Name = "Label_to"
        Me.Label_to.Size = New System.Drawing.Size(19, 13)
        Me.Label_to.TabIndex = 9
        Me.Label_to.Text = "по"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ФайлToolStripMenuItem, Me.НастройкиToolStripMenuItem, Me.СервисToolStripMenuItem, Me.СправкаToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1129, 24)
        Me.MenuStrip1.TabIndex = 11
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ФайлToolStripMenuItem
        '
        Me.ФайлToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menu_exit})
        Me.ФайлToolStripMenuItem.Name = "ФайлToolStripMenuItem"
        Me.ФайлToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ФайлToolStripMenuItem.Text = "Файл"
        '
        'menu_exit
        '
        Me.menu_exit.Name = "menu_exit"
        Me.menu_exit.Size = New System.Drawing.Size(109, 22)
        Me.menu_exit.Text = "Выход"
        '
        'НастройкиToolStripMenuItem
        '
        Me.НастройкиToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ОбъектыToolStripMenuItem, Me.ОповещениеToolStripMenuItem, Me.АдминToolStripMenuItem, Me.ЦветToolStripMenuItem, Me.ТекстToolStripMenuItem})
        Me.НастройкиToolStripMenuItem.Name = "НастройкиToolStripMenuItem"
        Me.НастройкиToolStripMenuItem.Size = New System.Drawing.Size(79, 20)
        Me.НастройкиToolStripMenuItem.Text = "Настройки"
        '
        'ОбъектыToolStripMenuItem
        '
        Me.ОбъектыToolStripMenuItem.Name = "ОбъектыToolStripMenuItem"
        Me.ОбъектыToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
        Me.ОбъектыToolStripMenuItem.Text = "Объект"
        '
        'ОповещениеToolStripMenuItem
        '
        Me.ОповещениеToolStripMenuItem.Name = "ОповещениеToolStripMenuItem"
        Me.ОповещениеToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
        Me.ОповещениеToolStripMenuItem.Text = "Оповещение"
        '
        'АдминToolStripMenuItem
        '
        Me.АдминToolStripMenuItem.Name = "АдминToolStripMenuItem"
        Me.АдминToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
        Me.АдминToolStripMenuItem.Text = "Администрирование"
        '
        'ЦветToolStripMenuItem
        '
        Me.ЦветToolStripMenuItem.Name = "ЦветToolStripMenuItem"
        Me.ЦветToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
        Me.ЦветToolStripMenuItem.Text = "Цвет"
        '
        'ТекстToolStripMenuItem
        '
        Me.ТекстToolStripMenuItem.Name = "ТекстToolStripMenuItem"
        Me.ТекстToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
        Me.ТекстToolStripMenuItem.Text = "Текст"
        '
        'СервисToolStripMenuItem
        '
        Me.СервисToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.СобытиеToolStripMenuItem, Me.НарядToolStripMenuItem, Me.ОтчетыToolStripMenuItem, Me.ЭкспортToolStripMenuItem, Me.КомандыToolStripMenuItem})
        Me.СервисToolStripMenuItem.Name = "СервисToolStripMenuItem"
        Me.СервисToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.СервисToolStripMenuItem.Text = "Сервис"
        '
        'СобытиеToolStripMenuItem
        '
        Me.СобытиеToolStripMenuItem.Name = "СобытиеToolStripMenuItem"
        Me.СобытиеToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.СобытиеToolStripMenuItem.Text = "Событие"
        '
        'НарядToolStripMenuItem
        '
        Me.НарядToolStripMenuItem.Name = "НарядToolStripMenuItem"
        Me.НарядToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.НарядToolStripMenuItem.Text = "Наряд"
        '
        'ОтчетыToolStripMenuItem
        '
        Me.ОтчетыToolStripMenuItem.Name = "ОтчетыToolStripMenuItem"
        Me.ОтчетыToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.ОтчетыToolStripMenuItem.Text = "Отчет"
        '
        'ЭкспортToolStripMenuItem
        '
        Me.ЭкспортToolStripMenuItem.Name = "ЭкспортToolStripMenuItem"
        Me.ЭкспортToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.ЭкспортToolStripMenuItem.Text = "Экспорт"
        '
        'КомандыToolStripMenuItem
        '
        Me.КомандыToolStripMenuItem.Name = "КомандыToolStripMenuItem"
        Me.КомандыToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.КомандыToolStripMenuItem.Text = "Команда"
        '
        'СправкаToolStripMenuItem
        '
        Me.СправкаToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_About, Me.БалансToolStripMenuItem, Me.ПомощьToolStripMenuItem})
        Me.СправкаToolStripMenuItem.Name = "СправкаToolStripMenuItem"
        Me.СправкаToolStripMenuItem.Size = New System.Drawing.Size(65, 20)
        Me.СправкаToolStripMenuItem.Text = "Справка"
        '
        'ToolStripMenuItem_About
        '
        Me.ToolStripMenuItem_About.Name = "ToolStripMenuItem_About"
        Me.ToolStripMenuItem_About.Size = New System.Drawing.Size(149, 22)
        Me.ToolStripMenuItem_About.Text = "О программе"
        '
        'БалансToolStripMenuItem
        '
        Me.БалансToolStripMenuItem.Name = "БалансToolStripMenuItem"
        Me.БалансToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.БалансToolStripMenuItem.Text = "Баланс"
        '
        'ПомощьToolStripMenuItem
        '
        Me.ПомощьToolStripMenuItem.Name = "ПомощьToolStripMenuItem"
        Me.ПомощьToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.ПомощьToolStripMenuItem.Text = "Помощь"
        '
        'TabControl_detal
        '
        Me.TabControl_detal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl_detal.Controls.Add(Me.TabPage1)
        Me.TabControl_detal.Controls.Add(Me.TabPage2)
        Me.TabControl_detal.Location = New System.Drawing.Point(2, 3)
        Me.TabControl_detal.Name = "TabControl_detal"
        Me.TabControl_detal.SelectedIndex = 0
        Me.TabControl_detal.Size = New System.Drawing.Size(519, 473)
        Me.TabControl_detal.TabIndex = 12
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label_detail)
        Me.TabPage1.Controls.Add(Me.DataGridView_object_detail)
        Me.TabPage1.Controls.Add(Me.Label_object)
        Me.TabPage1.Controls.Add(Me.DataGridView_event_detals)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(511, 447)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Детализация"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label_detail
        '
        Me.Label_detail.AutoSize = True
        Me.Label_detail.Location = New System.Drawing.Point(6, 8)
        Me.Label_detail.Name = "Label_detail"
        Me.Label_detail.Size = New System.Drawing.Size(16, 13)
        Me.Label_detail.TabIndex = 5
        Me.Label_detail.Text = "   "
        '
        'DataGridView_object_detail
        '
        Me.DataGridView_object_detail.AllowUserToAddRows = False
        Me.DataGridView_object_detail.AllowUserToDeleteRows = False
        Me.DataGridView_object_detail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView_object_detail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_object_detail.Location = New System.Drawing.Point(0, 55)
        Me.DataGridView_object_detail.Name = "DataGridView_object_detail"
        Me.DataGridView_object_detail.ReadOnly = True
        Me.DataGridView_object_detail.Size = New System.Drawing.Size(509, 391)
        Me.DataGridView_object_detail.TabIndex = 4
        '
        'Label_object
        '
        Me.Label_object.AutoSize = True
        Me.Label_object.Location = New System.Drawing.Point(115, 3)
        Me.Label_object.Name = "Label_object"
        Me.Label_object.Size = New System.Drawing.Size(16, 13)
        Me.Label_object.TabIndex = 3
        Me.Label_object.Text = "   "
        '
        'DataGridView_event_detals
        '
        Me.DataGridView_event_detals.AllowUserToAddRows = False
        Me.DataGridView_event_detals.AllowUserToDeleteRows = False
        Me.DataGridView_event_detals.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView_event_detals.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_event_detals.Location = New System.Drawing.Point(0, 55)
        Me.DataGridView_event_detals.Name = "DataGridView_event_detals"
        Me.DataGridView_event_detals.ReadOnly = True
        Me.DataGridView_event_detals.Size = New System.Drawing.Size(509, 391)
        Me.DataGridView_event_detals.TabIndex = 2
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.CheckBox_wide)
        Me.TabPage2.Controls.Add(Me.CheckBox_traffic)
        Me.TabPage2.Controls.Add(Me.CheckBox_big_map)
        Me.TabPage2.Controls.Add(Me.ComboBox_map_info)
        Me.TabPage2.Controls.Add(Me.ComboBox_map_type)
        Me.TabPage2.Controls.Add(Me.WebView21)
        Me.TabPage2.Controls.Add(Me.WebBrowser1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(511, 447)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Карта"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'CheckBox_wide
        '
        Me.CheckBox_wide.AutoSize = True
        Me.CheckBox_wide.Location = New System.Drawing.Point(277, 7)
        Me.CheckBox_wide.Name = "CheckBox_wide"
        Me.CheckBox_wide.Size = New System.Drawing.Size(84, 17)
        Me.CheckBox_wide.TabIndex = 13
        Me.CheckBox_wide.Text = "развернуть"
        Me.CheckBox_wide.UseVisualStyleBackColor = True
        Me.CheckBox_wide.Visible = False
        '
        'CheckBox_traffic
        '
        Me.CheckBox_traffic.AutoSize = True
        Me.CheckBox_traffic.Location = New System.Drawing.Point(200, 45)
        Me.CheckBox_traffic.Name = "CheckBox_traffic"
        Me.CheckBox_traffic.Size = New System.Drawing.Size(71, 17)
        Me.CheckBox_traffic.TabIndex = 12
        Me.CheckBox_traffic.Text = "траффик"
        Me.CheckBox_traffic.UseVisualStyleBackColor = True
        '
        'CheckBox_big_map
        '
        Me.CheckBox_big_map.AutoSize = True
        Me.CheckBox_big_map.Location = New System.Drawing.Point(343, 7)
        Me.CheckBox_big_map.Name = "CheckBox_big_map"
        Me.CheckBox_big_map.Size = New System.Drawing.Size(153, 17)
        Me.CheckBox_big_map.TabIndex = 11
        Me.CheckBox_big_map.Text = "отдельное окно с картой"
        Me.CheckBox_big_map.UseVisualStyleBackColor = True
        Me.CheckBox_big_map.Visible = False
        '
        'ComboBox_map_info
        '
        Me.ComboBox_map_info.FormattingEnabled = True
        Me.ComboBox_map_info.Items.AddRange(New Object() {"Событие объекта", "Маршрут объекта", "Все события", "Все объекты"})
        Me.ComboBox_map_info.Location = New System.Drawing.Point(3, 5)
        Me.ComboBox_map_info.Name = "ComboBox_map_info"
        Me.ComboBox_map_info.Size = New System.Drawing.Size(146, 21)
        Me.ComboBox_map_info.TabIndex = 10
        '
        'ComboBox_map_type
        '
        Me.ComboBox_map_type.FormattingEnabled = True
        Me.ComboBox_map_type.Items.AddRange(New Object() {"GOOGLE", "YANDEX"})
        Me.ComboBox_map_type.Location = New System.Drawing.Point(155, 5)
        Me.ComboBox_map_type.Name = "ComboBox_map_type"
        Me.ComboBox_map_type.Size = New System.Drawing.Size(116, 21)
        Me.ComboBox_map_type.TabIndex = 9
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 32)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(509, 414)
        Me.WebBrowser1.TabIndex = 8
        Me.WebBrowser1.Url = New System.Uri("", System.UriKind.Relative)
        '
        'Button_send
        '
        Me.Button_send.Location = New System.Drawing.Point(1060, 30)
        Me.Button_send.Name = "Button_send"
        Me.Button_send.Size = New System.Drawing.Size(60, 27)
        Me.Button_send.TabIndex = 13
        Me.Button_send.Text = "send"
        Me.Button_send.UseVisualStyleBackColor = True
        Me.Button_send.Visible = False
        '
        'Label_account
        '
        Me.Label_account.AutoSize = True
        Me.Label_account.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label_account.Location = New System.Drawing.Point(379, 0)
        Me.Label_account.Name = "Label_account"
        Me.Label_account.Size = New System.Drawing.Size(153, 20)
        Me.Label_account.TabIndex = 14
        Me.Label_account.Text = "Учетная запись: "
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 86400000
        '
        'ComboBox_gui_lang
        '
        Me.ComboBox_gui_lang.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_gui_lang.FormattingEnabled = True
        Me.ComboBox_gui_lang.Items.AddRange(New Object() {"UA", "EN", "RU"})
        Me.ComboBox_gui_lang.Location = New System.Drawing.Point(1082, 2)
        Me.ComboBox_gui_lang.Name = "ComboBox_gui_lang"
        Me.ComboBox_gui_lang.Size = New System.Drawing.Size(42, 21)
        Me.ComboBox_gui_lang.TabIndex = 19
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 63)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel1.Controls.Add(Me.TabControl1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl_detal)
        Me.SplitContainer1.Size = New System.Drawing.Size(1129, 483)
        Me.SplitContainer1.SplitterDistance = 603
        Me.SplitContainer1.TabIndex = 20
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(949, 14)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(86, 55)
        Me.RichTextBox1.TabIndex = 21
        Me.RichTextBox1.Text = ""
        Me.RichTextBox1.Visible = False
        '
        'WebView21
        '
        Me.WebView21.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        WebView21.CreationProperties = Nothing
        WebView21.DefaultBackgroundColor = System.Drawing.Color.White
        WebView21.Location = New System.Drawing.Point(0, 32)
        WebView21.MinimumSize = New System.Drawing.Size(20, 20)
        WebView21.Name = "WebView21"
        WebView21.Size = New System.Drawing.Size(509, 414)
        WebView21.Source = New System.Uri("https://www.whatsmybrowser.org", System.UriKind.Absolute)
        WebView21.TabIndex = 22
        WebView21.ZoomFactor = 1.0R
        '
        'Form_main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1129, 541)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ComboBox_gui_lang)
        Me.Controls.Add(Me.Label_account)
        Me.Controls.Add(Me.Button_send)
        Me.Controls.Add(Me.Label_to)
        Me.Controls.Add(Me.Label_from)
        Me.Controls.Add(Me.DateTimePicker_to)
        Me.Controls.Add(Me.DateTimePicker_from)
        Me.Controls.Add(Me.Button_refresh)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form_main"
        Me.Text = "Monitor MIDALIO"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage_event.ResumeLayout(False)
        Me.TabPage_event.PerformLayout()
        CType(Me.DataGridView_collected_data, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_device.ResumeLayout(False)
        CType(Me.DataGridView_objects_data, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_nariad.ResumeLayout(False)
        CType(Me.DataGridView_nariad_data, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_report.ResumeLayout(False)
        CType(Me.DataGridView_report, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_nitification.ResumeLayout(False)
        CType(Me.DataGridView_notification, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_export.ResumeLayout(False)
        Me.TabPage_export.PerformLayout()
        Me.TabPage_admin.ResumeLayout(False)
        CType(Me.DataGridView_admin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_color.ResumeLayout(False)
        CType(Me.DataGridView_text_color, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_text.ResumeLayout(False)
        CType(Me.DataGridView_autoreplace, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_balance.ResumeLayout(False)
        Me.TabPage_balance.PerformLayout()
        CType(Me.DataGridView_balance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_supervisor.ResumeLayout(False)
        Me.TabPage_supervisor.PerformLayout()
        CType(Me.DataGridView_accounts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_supervisor2.ResumeLayout(False)
        Me.TabPage_supervisor2.PerformLayout()
        CType(Me.DataGridView_device_account, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.TabControl_detal.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.DataGridView_object_detail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView_event_detals, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.WebView21, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
