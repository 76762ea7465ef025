Imports System.Xml.Linq

Module ExportTests
    ''' <summary>
    ''' This is the XML Spreadsheet namespace; every element and attribute name read from the
    ''' workbook must be qualified with it, or the lookups below find nothing.
    ''' </summary>
    Private ReadOnly ss As XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"

    ''' <summary>Exports through the button and its file dialog, and reads the workbook back.</summary>
    Function Export(main As Form_main) As Dictionary(Of String, List(Of String()))
        ' Old exports are deleted first, so the single Export_*.xls found after the click can only
        ' be the one that this click wrote.
        For Each old In Directory.GetFiles(Application.StartupPath, "Export_*")
            File.Delete(old)
        Next
        ' Tab 5 holds the export button, so the click happens with that page showing.
        main.TabControl1.SelectedIndex = 5
        main.Button_export_to_exel.PerformClick()
        Dim written = Directory.GetFiles(Application.StartupPath, "Export_*.xls")
        Check(written.Length = 1, "one workbook written")
        ' Maps each worksheet name to its rows, each row being an array of trimmed cell texts;
        ' ToDictionary throws if two sheets share a name.
        Return XDocument.Load(written(0)).Root.Elements(ss + "Worksheet").ToDictionary(
            Function(w) w.Attribute(ss + "Name").Value,
            Function(w) w.Descendants(ss + "Row").Select(Function(r) r.Elements(ss + "Cell").Select(Function(c) c.Value.Trim()).ToArray()).ToList())
    End Function

    Function Headers(grid As DataGridView) As String()
        ' Header texts in column order, to compare with a sheet's first row.
        Return grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText).ToArray()
    End Function

    Sub SheetsFollowTheTickedBoxes()
        ' Giving the name & and < shows whether these characters survive the XML writing; the
        ' Finally puts the plain name back.
        Sql("UPDATE objects SET name='Car 2 & <Van>' WHERE name='Car 2'")
        Dim main = SignIn("demo", "demo", "admin", "admin")
        Try
            ShowDay(main)
            Report(main, 2, 1, "Car 1")
            main.ComboBox_report_sensor.SelectedItem = "Temperature"
            main.Button_do_report.PerformClick()
            ' Clicking the report's first cell opens the chart window whose hidden grid feeds the
            ' Graph_data sheet.
            ClickCell(main.DataGridView_report, 0, 0)
            main.TabControl1.SelectedIndex = 9
            For Each box In {main.CheckBox_export_event, main.CheckBox_export_report, main.CheckBox_export_graph, main.CheckBox_export_balance}
                box.Checked = True
            Next
            Dim book = Export(main)
            Check(book.Keys.SequenceEqual({"Event", "Report", "Graph_data", "Balance"}), "sheets: " & String.Join(",", book.Keys))
            For Each sheet In {("Event", main.DataGridView_collected_data), ("Report", main.DataGridView_report), ("Graph_data", Forms.Form_sensor_detals.DataGridView_sensor_detals), ("Balance", main.DataGridView_balance)}
                Dim written = book(sheet.Item1)
                ' Row 0 of each sheet must be the grid's headers, so a sheet has one row more than
                ' its grid.
                Check(written(0).SequenceEqual(Headers(sheet.Item2)), sheet.Item1 & " headers")
                Check(written.Count = Rows(sheet.Item2).Count + 1, sheet.Item1 & " rows")
                ' Checks the first data row's column 0 and the last row's column 1 against the
                ' grid, covering both ends of the sheet.
                Check(written(1)(0) = sheet.Item2(0, 0).Value.ToString() AndAlso written.Last()(1) = sheet.Item2(1, Rows(sheet.Item2).Count - 1).Value.ToString(), sheet.Item1 & " values")
            Next
            Check(book("Report")(1).Take(4).SequenceEqual({"Temperature", "9.5", "19", "23"}), "the report's figures")
            Check(book("Event").Any(Function(r) r(1) = "Car 2 & <Van>"), "a name with & and <")
            main.CheckBox_export_event.Checked = False
            main.CheckBox_export_graph.Checked = False
            ' With two boxes cleared, the next export must hold only Report and Balance, in that
            ' order.
            Check(Export(main).Keys.SequenceEqual({"Report", "Balance"}), "only the ticked boxes")
            Forms.Form_sensor_detals.Close()
        Finally
            Sql("UPDATE objects SET name='Car 2' WHERE name='Car 2 & <Van>'")
            main.Close()
        End Try
    End Sub

    Sub SupervisorGetsTheFinancialSheet()
        Dim main = SignIn("supervisor", "super", "admin", "admin")
        Try
            ' Sets the period start before the financial report is built.
            main.DateTimePicker_from.Value = New Date(2026, 11, 1)
            main.TabControl1.SelectedIndex = 11
            main.Button_finanse_report.PerformClick()
            main.CheckBox_export_event.Checked = True
            Dim book = Export(main)
            Check(book.Keys.SequenceEqual({"financial report"}), "one sheet")
            Dim rows = book("financial report")
            ' The sheet holds a title row, a header row, then one row per account, so 2 + 3 rows
            ' means three accounts in the data.
            Check(rows(0)(0) = main.Label_detail.Text AndAlso rows(1).SequenceEqual(Headers(main.DataGridView_object_detail)) AndAlso rows.Count = 2 + 3, "title, headers and one row per account")
        Finally
            main.Close()
        End Try
    End Sub
End Module
