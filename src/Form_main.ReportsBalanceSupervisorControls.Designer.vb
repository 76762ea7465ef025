Partial Class Form_main
    Inherits System.Windows.Forms.Form

    Friend WithEvents DataGridView_text_color As DataGridView
    Friend WithEvents ComboBox_map_info As ComboBox
    Friend WithEvents Label_account As Label
    Friend WithEvents DataGridView_report As DataGridView
    Friend WithEvents Button_do_report As Button
    Friend WithEvents ComboBox_report_object_list As ComboBox
    Friend WithEvents ComboBox_report_type As ComboBox
    Friend WithEvents TabPage_text As TabPage
    Friend WithEvents Button_autoreplace_save As Button
    Friend WithEvents DataGridView_autoreplace As DataGridView
    Friend WithEvents TabPage_balance As TabPage
    Friend WithEvents DataGridView_balance As DataGridView
    Friend WithEvents CheckBox_collected_color_modify As CheckBox
    Friend WithEvents ЦветToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ТекстToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents БалансToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Button_export_to_exel As Button
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents CheckBox_export_graph As CheckBox
    Friend WithEvents CheckBox_export_report As CheckBox
    Friend WithEvents CheckBox_export_event As CheckBox
    Friend WithEvents DataGridView_object_detail As DataGridView
    Friend WithEvents TabPage_supervisor As TabPage
    Friend WithEvents Button_account_save As Button
    Friend WithEvents DataGridView_accounts As DataGridView
    Friend WithEvents DataGridView_device_account As DataGridView
    Friend WithEvents ComboBox_accounts As ComboBox
    Friend WithEvents Button_add_sum As Button
    Friend WithEvents TextBox_sum As TextBox
    Friend WithEvents TextBox_account As TextBox
    Friend WithEvents Button_add_account As Button
    Friend WithEvents ComboBox_sum_type As ComboBox
    Friend WithEvents Timer2 As Timer
    Friend WithEvents Button_balance_query As Button
    Friend WithEvents CheckBox_export_balance As CheckBox
    Friend WithEvents TabPage_nitification As TabPage
    Friend WithEvents Button_notification_save As Button
    Friend WithEvents DataGridView_notification As DataGridView
    Friend WithEvents CheckBox_collected_text_modify As CheckBox
    Friend WithEvents ОповещениеToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Button_add_notification As Button
    Friend WithEvents ComboBox_notification_sensor As ComboBox
    Friend WithEvents ComboBox_notification_object As ComboBox
End Class
