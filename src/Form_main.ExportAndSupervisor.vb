' Adds to Form_main a great-circle distance helper, menu shortcuts that switch TabControl1 pages,
' an export of chosen grids to an XML spreadsheet file, resize logic that stretches tabs and grids
' with the form, and account-balance editing backed by MySQL. The export button builds a file
' name, deletes any existing file and calls ExportToExcel through the shared FlNm field.
' ExportToExcel reads the grids directly and writes one worksheet per ticked grid, or a single
' detail sheet when db_account_name equals SUPERVISOR. Account edits mark Button_account_save with
' color_attention until saved through da_. Balance operations read the newest history row and
' insert a new one, reusing one MySqlCommand whose parameters carry over from query to query.
Imports MySql.Data.MySqlClient
Imports System.Globalization
Imports System.IO
Imports Microsoft.Web.WebView2.Core.CoreWebView2Environment
Imports System.Windows.Forms.DataVisualization.Charting
Imports Newtonsoft


Partial Public Class Form_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the distance between two points given in degrees by finding the central angle
    ''' between them on a sphere and scaling it by R. Any exception is swallowed, and the function
    ''' then returns its default value of 0.
    ''' </summary>
    Function calculateDistance(ByVal lat1_d As Double, ByVal lon1_d As Double, ByVal lat2_d As Double, ByVal lon2_d As Double) As Double
        ' R is in the same unit as the returned distance, because the central angle in radians is
        ' multiplied by it.
        Dim R As Double = 6372795
        Dim lat1, lat2, long1, long2 As Double
        Dim cl1, cl2, sl1, sl2, delta As Double
        Dim cdelta, sdelta As Double
        Dim y, x, ad As Double
        Try
            ' Degrees are converted to radians because Math.Sin and Math.Cos expect radians.
            lat1 = lat1_d * Math.PI / 180
            lat2 = lat2_d * Math.PI / 180
            long1 = lon1_d * Math.PI / 180
            long2 = lon2_d * Math.PI / 180
            cl1 = Math.Cos(lat1)
            cl2 = Math.Cos(lat2)
            sl1 = Math.Sin(lat1)
            sl2 = Math.Sin(lat2)
            delta = long2 - long1
            cdelta = Math.Cos(delta)
            sdelta = Math.Sin(delta)
            ' y is the magnitude of the cross-product term and x (next line) the dot-product term
            ' of the two unit position vectors, so y is the sine and x the cosine of the central
            ' angle, each up to the same factor.
            y = Math.Sqrt((cl2 * sdelta) ^ 2 + (cl1 * sl2 - sl1 * cl2 * cdelta) ^ 2)
            x = sl1 * sl2 + cl1 * cl2 * cdelta
            ' Atan2 of sine and cosine gives the angle in 0..π with good precision for both very
            ' close and nearly opposite points, where an arccos of x alone would lose accuracy.
            ad = Math.Atan2(y, x)
            ' Example: two points on the equator one degree apart give cl1 = cl2 = 1 and sl1 = sl2
            ' = 0. Then y = sin(δ) and x = cos(δ), so ad = δ ≈ 0.0174533 rad. The result is about
            ' 0.0174533 × 6372795 ≈ 111226.
            calculateDistance = ad * R
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Each of these three menu handlers jumps to a fixed TabControl1 page and unchecks
    ''' CheckBox_wide, which Form1_Resize reads when it decides whether to add extra width to the
    ''' detail area.
    ''' </summary>
    Private Sub ЦветToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ЦветToolStripMenuItem.Click
        TabControl1.SelectedIndex = 7
        CheckBox_wide.Checked = False
    End Sub

    Private Sub ТекстToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ТекстToolStripMenuItem.Click
        TabControl1.SelectedIndex = 8
        CheckBox_wide.Checked = False
    End Sub

    Private Sub БалансToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles БалансToolStripMenuItem.Click
        TabControl1.SelectedIndex = 9
        CheckBox_wide.Checked = False
    End Sub

    ''' <summary>
    ''' Offers a default file name built from the current time, then writes the export and opens the
    ''' file with its associated application. ExportToExcel shows its own errors; the others are
    ''' swallowed.
    ''' </summary>
    Private Sub Button_export_to_exel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_export_to_exel.Click
        Dim export_name As String
        Try
            ' Date.Now is turned into text with the current culture, so separators vary. Colons,
            ' spaces, dots and slashes are all replaced so that any culture's format yields a
            ' legal file name, e.g. the pattern "dd.MM.yyyy HH:mm:ss" becomes
            ' "dd-MM-yyyy_HH-mm-ss".
            export_name = Replace((Date.Now), ":", "-")
            export_name = Replace(export_name, " ", "_")
            export_name = Replace(export_name, ".", "-")
            export_name = Replace(export_name, "/", "-")
            export_name = "Export_" & export_name
            SaveFileDialog1.Filter = "Excel Format (*.xls)|*.xls"
            SaveFileDialog1.FileName = export_name
            SaveFileDialog1.InitialDirectory = Application.StartupPath
            If (SaveFileDialog1.ShowDialog() = DialogResult.OK) Then
                ' FlNm is the form-level field that ExportToExcel writes to, so it must be set
                ' before that call.
                FlNm = SaveFileDialog1.FileName
                ' The old file is removed first. A delete failure, such as a file still open
                ' elsewhere, jumps to the empty Catch, and no export happens.
                If File.Exists(FlNm) Then
                    File.Delete(FlNm)
                End If
                ExportToExcel()
                ' Process.Start on a file path opens it with the application registered for its
                ' extension.
                Process.Start(FlNm)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Releases a COM runtime wrapper. Failures are reported in a message box instead of being
    ''' thrown, and the Finally block forces a garbage collection in both cases.
    ''' </summary>
    Private Sub releaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
            MessageBox.Show("Exception Occured while releasing object " + ex.ToString())
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the XML spreadsheet (SpreadsheetML) format as plain text rather than a binary
    ''' workbook. Every cell is written with type String, so numbers and dates arrive in the file as
    ''' text exactly as the grid formats them. Rows are read through the grid indexer, so hidden
    ''' columns are exported too.
    ''' </summary>
    Private Sub ExportToExcel()
        Dim fstream As StreamWriter
        Dim cnt, i As Integer
        ' Texts are escaped, so an &, < or > in a header or value keeps the XML well formed.
        Dim xml_text As Func(Of Object, String) = Function(v) System.Security.SecurityElement.Escape(Convert.ToString(v))
        Try
            ' False truncates any existing file instead of appending to it.
            fstream = New StreamWriter(FlNm, False)
            fstream.WriteLine("<?xml version=""1.0""?>")
            ' This processing instruction marks the XML as a spreadsheet, so the file can be
            ' recognised as one despite its .xls extension.
            fstream.WriteLine("<?mso-application progid=""Excel.Sheet""?>")
            fstream.WriteLine("<Workbook xmlns=""urn:schemas-microsoft-com:office:spreadsheet"" xmlns:ss=""urn:schemas-microsoft-com:office:spreadsheet"">")
            ' Three styles are declared once and referenced by ID: hdr is a bold, centred header
            ' with left, right and top borders; ksg is the plain row style; isi gives 10-point
            ' data cells a full border.
            fstream.WriteLine("    <Styles>")
            fstream.WriteLine("        <Style ss:ID=""hdr"">")
            fstream.WriteLine("            <Alignment ss:Horizontal=""Center""/>")
            fstream.WriteLine("            <Borders>")
            fstream.WriteLine("                <Border ss:Position=""Left"" ss:LineStyle=""Continuous"" ss:Weight=""1""/>")
            fstream.WriteLine("                <Border ss:Position=""Right"" ss:LineStyle=""Continuous"" ss:Weight=""1""/>")
            fstream.WriteLine("                <Border ss:Position=""Top"" ss:LineStyle=""Continuous"" ss:Weight=""1""/>")
            fstream.WriteLine("            </Borders>")
            fstream.WriteLine("            <Font ss:FontName=""Calibri"" ss:Size=""11"" ss:Bold=""1""/>")
            fstream.WriteLine("        </Style>")

            fstream.WriteLine("        <Style ss:ID=""ksg"">")
            fstream.WriteLine("            <Alignment ss:Vertical=""Bottom""/>")
            fstream.WriteLine("            <Borders/>")
            fstream.WriteLine("            <Font ss:FontName=""Calibri""/>")
            fstream.WriteLine("        </Style>")

            fstream.WriteLine("        <Style ss:ID=""isi"">")
            fstream.WriteLine("            <Borders>")
            fstream.WriteLine("                <Border ss:Position=""Bottom"" ss:LineStyle=""Continuous"" ss:Weight=""1""/>")
            fstream.WriteLine("                <Border ss:Position=""Left"" ss:LineStyle=""Continuous"" ss:Weight=""1""/>")
            fstream.WriteLine("                <Border ss:Position=""Right"" ss:LineStyle=""Continuous"" ss:Weight=""1""/>")
            fstream.WriteLine("                <Border ss:Position=""Top"" ss:LineStyle=""Continuous"" ss:Weight=""1""/>")
            fstream.WriteLine("            </Borders>")
            fstream.WriteLine("            <Font ss:FontName=""Calibri"" ss:Size=""10""/>")
            fstream.WriteLine("        </Style>")

            fstream.WriteLine("    </Styles>")

            ' Accounts other than SUPERVISOR get up to four sheets chosen by checkboxes. The
            ' supervisor gets only the detail sheet in the Else branch. If no checkbox is ticked,
            ' the workbook has styles but no worksheet.
            If db_account_name.Equals(SUPERVISOR) = False Then
                If (CheckBox_export_event.Checked) Then
                    fstream.WriteLine("    <Worksheet ss:Name=" + Chr(34) + "Event" + Chr(34) + ">")
                    fstream.WriteLine("        <Table>")
                    fstream.WriteLine("            <Row ss:StyleID=""ksg"">")
                    ' The header row takes one cell per grid column, in column-collection order.
                    ' Each data row below uses the same indexes, so headers and values stay
                    ' aligned.
                    For cnt = 0 To DataGridView_collected_data.Columns.Count - 1
                        fstream.WriteLine("            <Cell ss:StyleID=""hdr"">")
                        fstream.WriteLine("                <Data ss:Type=""String"">{0}</Data>", xml_text(DataGridView_collected_data.Columns(cnt).HeaderText))
                        fstream.WriteLine("            </Cell>")
                    Next
                    fstream.WriteLine("            </Row>")
                    For Each rw As System.Windows.Forms.DataGridViewRow In DataGridView_collected_data.Rows
                        ' The placeholder row a grid shows for adding new entries holds no data
                        ' and is skipped.
                        If rw.IsNewRow = False Then
                            ' DoEvents lets the form handle pending messages during long exports.
                            ' In this sheet it runs once per row; in the other sheets it runs once
                            ' per cell.
                            Application.DoEvents()
                            fstream.WriteLine("        <Row ss:StyleID=""ksg"" ss:utoFitHeight =""0"">")
                            For i = 0 To DataGridView_collected_data.Columns.Count - 1
                                fstream.WriteLine("        <Cell ss:StyleID=""isi"">")
                                fstream.WriteLine("            <Data ss:Type=""String"">{0}</Data>", xml_text(DataGridView_collected_data(i, rw.Index).Value))
                                fstream.WriteLine("        </Cell>")
                            Next
                            fstream.WriteLine("        </Row>")
                        End If
                    Next
                    fstream.WriteLine("        </Table>")
                    fstream.WriteLine("    </Worksheet>")
                End If

                If (CheckBox_export_report.Checked) Then
                    fstream.WriteLine("    <Worksheet ss:Name=" + Chr(34) + "Report" + Chr(34) + ">")
                    fstream.WriteLine("        <Table>")
                    fstream.WriteLine("            <Row ss:StyleID=""ksg"">")
                    For cnt = 0 To DataGridView_report.Columns.Count - 1
                        fstream.WriteLine("            <Cell ss:StyleID=""hdr"">")
                        fstream.WriteLine("                <Data ss:Type=""String"">{0}</Data>", xml_text(DataGridView_report.Columns(cnt).HeaderText))
                        fstream.WriteLine("            </Cell>")
                    Next
                    fstream.WriteLine("            </Row>")
                    For Each rw As System.Windows.Forms.DataGridViewRow In DataGridView_report.Rows
                        If rw.IsNewRow = False Then
                            fstream.WriteLine("        <Row ss:StyleID=""ksg"" ss:utoFitHeight =""0"">")
                            For i = 0 To DataGridView_report.Columns.Count - 1
                                Application.DoEvents()
                                fstream.WriteLine("        <Cell ss:StyleID=""isi"">")
                                fstream.WriteLine("            <Data ss:Type=""String"">{0}</Data>", xml_text(DataGridView_report(i, rw.Index).Value))
                                fstream.WriteLine("        </Cell>")
                            Next
                            fstream.WriteLine("        </Row>")
                        End If
                    Next
                    fstream.WriteLine("        </Table>")
                    fstream.WriteLine("    </Worksheet>")
                End If


                ' Graph data comes from the grid on Form_sensor_detals, reached through its
                ' default form instance rather than a control of this form.
                If (CheckBox_export_graph.Checked) Then
                    fstream.WriteLine("    <Worksheet ss:Name=" + Chr(34) + "Graph_data" + Chr(34) + ">")
                    fstream.WriteLine("        <Table>")
                    fstream.WriteLine("            <Row ss:StyleID=""ksg"">")
                    For cnt = 0 To Form_sensor_detals.DataGridView_sensor_detals.Columns.Count - 1
                        fstream.WriteLine("            <Cell ss:StyleID=""hdr"">")
                        fstream.WriteLine("                <Data ss:Type=""String"">{0}</Data>", xml_text(Form_sensor_detals.DataGridView_sensor_detals.Columns(cnt).HeaderText))
                        fstream.WriteLine("            </Cell>")
                    Next
                    fstream.WriteLine("            </Row>")
                    For Each rw As System.Windows.Forms.DataGridViewRow In Form_sensor_detals.DataGridView_sensor_detals.Rows
                        If rw.IsNewRow = False Then
                            fstream.WriteLine("        <Row ss:StyleID=""ksg"" ss:utoFitHeight =""0"">")
                            For i = 0 To Form_sensor_detals.DataGridView_sensor_detals.Columns.Count - 1
                                Application.DoEvents()
                                fstream.WriteLine("        <Cell ss:StyleID=""isi"">")
                                fstream.WriteLine("            <Data ss:Type=""String"">{0}</Data>", xml_text(Form_sensor_detals.DataGridView_sensor_detals(i, rw.Index).Value))
                                fstream.WriteLine("        </Cell>")
                            Next
                            fstream.WriteLine("        </Row>")
                        End If
                    Next
                    fstream.WriteLine("        </Table>")
                    fstream.WriteLine("    </Worksheet>")
                End If

                If (CheckBox_export_balance.Checked) Then
                    fstream.WriteLine("    <Worksheet ss:Name=" + Chr(34) + "Balance" + Chr(34) + ">")
                    fstream.WriteLine("        <Table>")
                    fstream.WriteLine("            <Row ss:StyleID=""ksg"">")
                    For cnt = 0 To DataGridView_balance.Columns.Count - 1
                        fstream.WriteLine("            <Cell ss:StyleID=""hdr"">")
                        fstream.WriteLine("                <Data ss:Type=""String"">{0}</Data>", xml_text(DataGridView_balance.Columns(cnt).HeaderText))
                        fstream.WriteLine("            </Cell>")
                    Next
                    fstream.WriteLine("            </Row>")
                    For Each rw As System.Windows.Forms.DataGridViewRow In DataGridView_balance.Rows
                        If rw.IsNewRow = False Then
                            fstream.WriteLine("        <Row ss:StyleID=""ksg"" ss:utoFitHeight =""0"">")
                            For i = 0 To DataGridView_balance.Columns.Count - 1
                                Application.DoEvents()
                                fstream.WriteLine("        <Cell ss:StyleID=""isi"">")
                                fstream.WriteLine("            <Data ss:Type=""String"">{0}</Data>", xml_text(DataGridView_balance(i, rw.Index).Value))
                                fstream.WriteLine("        </Cell>")
                            Next
                            fstream.WriteLine("        </Row>")
                        End If
                    Next
                    fstream.WriteLine("        </Table>")
                    fstream.WriteLine("    </Worksheet>")
                End If
            Else
                ' The supervisor sheet begins with one title row holding Label_detail's text,
                ' followed by the column headers and rows of DataGridView_object_detail.
                fstream.WriteLine("    <Worksheet ss:Name=" + Chr(34) + "financial report" + Chr(34) + ">")
                fstream.WriteLine("        <Table>")
                fstream.WriteLine("            <Row ss:StyleID=""ksg"">")
                fstream.WriteLine("            <Cell ss:StyleID=""hdr"">")
                fstream.WriteLine("                <Data ss:Type=""String"">{0}</Data>", xml_text(Label_detail.Text))
                fstream.WriteLine("            </Cell>")
                fstream.WriteLine("            </Row>")

                fstream.WriteLine("            <Row ss:StyleID=""ksg"">")
                For cnt = 0 To DataGridView_object_detail.Columns.Count - 1
                    fstream.WriteLine("            <Cell ss:StyleID=""hdr"">")
                    fstream.WriteLine("                <Data ss:Type=""String"">{0}</Data>", xml_text(DataGridView_object_detail.Columns(cnt).HeaderText))
                    fstream.WriteLine("            </Cell>")
                Next
                fstream.WriteLine("            </Row>")
                For Each rw As System.Windows.Forms.DataGridViewRow In DataGridView_object_detail.Rows
                    If rw.IsNewRow = False Then
                        fstream.WriteLine("        <Row ss:StyleID=""ksg"" ss:utoFitHeight =""0"">")
                        For i = 0 To DataGridView_object_detail.Columns.Count - 1
                            Application.DoEvents()
                            fstream.WriteLine("        <Cell ss:StyleID=""isi"">")
                            fstream.WriteLine("            <Data ss:Type=""String"">{0}</Data>", xml_text(DataGridView_object_detail(i, rw.Index).Value))
                            fstream.WriteLine("        </Cell>")
                        Next
                        fstream.WriteLine("        </Row>")
                    End If
                Next
                fstream.WriteLine("        </Table>")
                fstream.WriteLine("    </Worksheet>")
            End If

            ' The closing Workbook tag must come after every Worksheet, or the XML is not well
            ' formed.
            fstream.WriteLine("</Workbook>")

            ' Close flushes the buffered writer. Without it the tail of the file could be missing.
            fstream.Close()
            fstream = Nothing
        Catch ex As Exception
            ' On any error the stream is closed so the file handle is released, and the message is
            ' shown.
            If fstream IsNot Nothing Then fstream.Close()
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sizes the tab controls and their grids and browsers from the form size. Each child keeps its
    ''' minimum size and grows by exactly as much as the form exceeds FORM_HEIGHT_MIN or
    ''' FORM_WIDTH_MIN. At or below the minimum, everything snaps back to the minimum constants.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As EventArgs)
        Dim shift As Integer = 0
        Try
            If Me.Height > FORM_HEIGHT_MIN Then
                ' Example: a form 100 pixels taller than FORM_HEIGHT_MIN makes TabControl1
                ' TABCONTROL1_HEIGHT_MIN + 100. Each grid is then TABCONTROL1_TABLES_HEIGHT_MIN +
                ' 100, because the grids are derived from the tab control's new height.
                Me.TabControl1.Height = TABCONTROL1_HEIGHT_MIN + Me.Height - FORM_HEIGHT_MIN
                Me.DataGridView_collected_data.Height = TABCONTROL1_TABLES_HEIGHT_MIN + Me.TabControl1.Height - TABCONTROL1_HEIGHT_MIN
                Me.DataGridView_objects_data.Height = TABCONTROL1_TABLES_HEIGHT_MIN + Me.TabControl1.Height - TABCONTROL1_HEIGHT_MIN
                Me.DataGridView_nariad_data.Height = TABCONTROL1_TABLES_HEIGHT_MIN + Me.TabControl1.Height - TABCONTROL1_HEIGHT_MIN
                Me.DataGridView_balance.Height = TABCONTROL1_TABLES_HEIGHT_MIN + Me.TabControl1.Height - TABCONTROL1_HEIGHT_MIN
                Me.DataGridView_admin.Height = TABCONTROL1_TABLES_HEIGHT_MIN + Me.TabControl1.Height - TABCONTROL1_HEIGHT_MIN
                Me.DataGridView_autoreplace.Height = TABCONTROL1_TABLES_HEIGHT_MIN + Me.TabControl1.Height - TABCONTROL1_HEIGHT_MIN
                Me.DataGridView_report.Height = TABCONTROL1_TABLES_HEIGHT_MIN + Me.TabControl1.Height - TABCONTROL1_HEIGHT_MIN
                Me.DataGridView_text_color.Height = TABCONTROL1_TABLES_HEIGHT_MIN + Me.TabControl1.Height - TABCONTROL1_HEIGHT_MIN
                Me.DataGridView_notification.Height = TABCONTROL1_TABLES_HEIGHT_MIN + Me.TabControl1.Height - TABCONTROL1_HEIGHT_MIN


                ' TabControl_detal grows by the same height difference, independently of
                ' TabControl1, and its grids and both browser controls follow it.
                Me.TabControl_detal.Height = TABCONTROL_DETAL_HEIGHT_MIN + Me.Height - FORM_HEIGHT_MIN
                Me.DataGridView_object_detail.Height = TABCONTROL_DETAL_TABLES_HEIGHT_MIN + Me.TabControl_detal.Height - TABCONTROL_DETAL_HEIGHT_MIN
                Me.DataGridView_event_detals.Height = TABCONTROL_DETAL_TABLES_HEIGHT_MIN + Me.TabControl_detal.Height - TABCONTROL_DETAL_HEIGHT_MIN
                Me.WebBrowser1.Height = TABCONTROL_DETAL_BROWSER_HEIGHT_MIN + Me.TabControl_detal.Height - TABCONTROL_DETAL_HEIGHT_MIN
                Me.WebView21.Height = TABCONTROL_DETAL_BROWSER_HEIGHT_MIN + Me.TabControl_detal.Height - TABCONTROL_DETAL_HEIGHT_MIN
            Else
                Me.TabControl1.Height = TABCONTROL1_HEIGHT_MIN
                Me.DataGridView_collected_data.Height = TABCONTROL1_TABLES_HEIGHT_MIN
                Me.DataGridView_objects_data.Height = TABCONTROL1_TABLES_HEIGHT_MIN
                Me.DataGridView_nariad_data.Height = TABCONTROL1_TABLES_HEIGHT_MIN
                Me.DataGridView_balance.Height = TABCONTROL1_TABLES_HEIGHT_MIN
                Me.DataGridView_admin.Height = TABCONTROL1_TABLES_HEIGHT_MIN
                Me.DataGridView_autoreplace.Height = TABCONTROL1_TABLES_HEIGHT_MIN
                Me.DataGridView_report.Height = TABCONTROL1_TABLES_HEIGHT_MIN
                Me.DataGridView_text_color.Height = TABCONTROL1_TABLES_HEIGHT_MIN
                Me.DataGridView_notification.Height = TABCONTROL1_TABLES_HEIGHT_MIN

                Me.TabControl_detal.Height = TABCONTROL_DETAL_HEIGHT_MIN
                Me.DataGridView_object_detail.Height = TABCONTROL_DETAL_TABLES_HEIGHT_MIN
                Me.DataGridView_event_detals.Height = TABCONTROL_DETAL_TABLES_HEIGHT_MIN
                Me.WebBrowser1.Height = TABCONTROL_DETAL_BROWSER_HEIGHT_MIN
                Me.WebView21.Height = TABCONTROL_DETAL_BROWSER_HEIGHT_MIN
            End If

            ' When CheckBox_wide is ticked, a fixed extra width is added to the detail area in
            ' both width branches below.
            If CheckBox_wide.Checked Then
                shift = 608
            Else
                shift = 0
            End If

            If Me.Width > FORM_WIDTH_MIN Then
                ' The language combo box is placed 70 pixels left of the form's right edge, so it
                ' moves with the border.
                ComboBox_gui_lang.Location = New System.Drawing.Point(Me.Width - 70, ComboBox_gui_lang.Location.Y)
                ' The shift is added only to the tab control here. Its children inherit it because
                ' their widths are computed from TabControl_detal.Width.
                Me.TabControl_detal.Width = TABCONTROL_DETAL_WIDTH_MIN + Me.Width - FORM_WIDTH_MIN + shift
                Me.DataGridView_object_detail.Width = TABCONTROL_DETAL_TABLES_WIDTH_MIN + Me.TabControl_detal.Width - TABCONTROL_DETAL_WIDTH_MIN
                Me.DataGridView_event_detals.Width = TABCONTROL_DETAL_TABLES_WIDTH_MIN + Me.TabControl_detal.Width - TABCONTROL_DETAL_WIDTH_MIN
                Me.WebBrowser1.Width = TABCONTROL_DETAL_BROWSER_WIDTH_MIN + Me.TabControl_detal.Width - TABCONTROL_DETAL_WIDTH_MIN
                Me.WebView21.Width = TABCONTROL_DETAL_BROWSER_WIDTH_MIN + Me.TabControl_detal.Width - TABCONTROL_DETAL_WIDTH_MIN
            Else
                ' Below the minimum width, each control gets its minimum plus the shift directly,
                ' since no tab width is being stretched.
                Me.TabControl_detal.Width = TABCONTROL_DETAL_WIDTH_MIN + shift
                Me.DataGridView_object_detail.Width = TABCONTROL_DETAL_TABLES_WIDTH_MIN + shift
                Me.DataGridView_event_detals.Width = TABCONTROL_DETAL_TABLES_WIDTH_MIN + shift
                Me.WebBrowser1.Width = TABCONTROL_DETAL_BROWSER_WIDTH_MIN + shift
                Me.WebView21.Width = TABCONTROL_DETAL_BROWSER_WIDTH_MIN + shift
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Commits pending grid edits and writes them to the database. elem_disable and elem_anable
    ''' bracket the work, and elem_anable sits after the Try block, so it runs even when saving
    ''' fails.
    ''' </summary>
    Private Sub Button_account_save_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_account_save.Click
        Try
            elem_disable()
            ' EndEdit commits the cell being edited, and EndCurrentEdit pushes the current row
            ' into the bound DataTable. Without both, da_.Update might not see the last change.
            Me.DataGridView_accounts.EndEdit()
            Me.BindingContext(Me.DataGridView_accounts.DataSource).EndCurrentEdit()
            ' The adapter sends the inserts, updates and deletes recorded in the DataTable. This
            ' assumes DataSource is a DataTable; any other type makes CType throw, and the save is
            ' silently skipped.
            Me.da_.Update(CType(Me.DataGridView_accounts.DataSource, Data.DataTable))
            load_account_data()
            ' A confirmation is shown only for gui_lang values UA, RU or EN; any other value shows
            ' nothing.
            If gui_lang = "UA" Then
                MessageBox.Show("Зміни збережено", "Для інформації", MessageBoxButtons.OK)
            End If
            If gui_lang = "RU" Then
                MessageBox.Show("Изменения сохранены", "Для информации", MessageBoxButtons.OK)
            End If
            If gui_lang = "EN" Then
                MessageBox.Show("Changes saved", "For information", MessageBoxButtons.OK)
            End If
            ' The highlight set by the CellValueChanged handler is cleared only after a successful
            ' update, so a failed save leaves the button marked.
            Me.Button_account_save.BackColor = button_color
        Catch ex As Exception
        End Try

        elem_anable()
    End Sub

    Private Sub CheckBox_collected_modify_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox_collected_color_modify.CheckedChanged
        load_collected_data()
    End Sub

    ''' <summary>
    ''' Although named for a click, this handles CellValueChanged. It marks unsaved changes only
    ''' while account_refresh is False, so values set while that flag is True do not trigger the
    ''' highlight.
    ''' </summary>
    Private Sub DataGridView_accounts_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView_accounts.CellValueChanged
        Try
            If account_refresh = False Then
                Me.Button_account_save.BackColor = color_attention
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ComboBox_accounts_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_accounts.SelectedIndexChanged
        Try
            ' Index 0 is treated as "no account chosen", so adding a sum stays disabled;
            ' Button_add_sum_Click repeats the check.
            If ComboBox_accounts.SelectedIndex = 0 Then
                Me.Button_add_sum.Enabled = False
            Else
                Me.Button_add_sum.Enabled = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds a balance operation for the chosen account by reading its id and credit, then its
    ''' latest balance_after. It inserts a history row only if both lookups found data.
    ''' </summary>
    Private Sub Button_add_sum_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_add_sum.Click
        Dim mysqlcomd As New MySqlCommand
        Dim mysql_rdr As MySqlDataReader
        Dim id As String = ""
        Dim balance_before_ As Double = 0
        Dim credit As Double = 0
        Dim balance_after_ As Double = 0
        Dim ac_exist As Boolean = False
        Dim bs_exist As Boolean = False
        Dim ac As String = ""

        elem_disable()
        Try
            If ComboBox_accounts.SelectedIndex > 0 Then
                ac = Me.ComboBox_accounts.Text
                mysqlcomd.Connection = conn
                ' If several rows share the account name, the loop keeps the values of the last
                ' row read.
                mysqlcomd.CommandText = "SELECT account_id, credit FROM accounts where account=@account"
                mysqlcomd.Parameters.AddWithValue("@account", ac)
                mysql_rdr = mysqlcomd.ExecuteReader()
                While mysql_rdr.Read()
                    id = mysql_rdr.GetValue(0)
                    credit = mysql_rdr.GetValue(1)
                    ac_exist = True
                End While
                mysql_rdr.Close()

                ' The subquery picks the highest history id for the account, so "latest" means
                ' last inserted, not latest operation_date.
                mysqlcomd.CommandText = "SELECT a.balance_after, a.operation_date FROM history_changes_balance a, (select max(id) as mm from history_changes_balance where account_id=@account_id) b WHERE a.id=b.mm"
                ' Parameters are added to the same command and never cleared. @account stays in
                ' the collection, and @account_id added here is what the INSERT below uses.
                mysqlcomd.Parameters.AddWithValue("@account_id", id)
                mysql_rdr = mysqlcomd.ExecuteReader()
                While mysql_rdr.Read()
                    balance_before_ = mysql_rdr.GetValue(0)
                    bs_exist = True
                End While
                mysql_rdr.Close()
                ' When the account has no history row yet, bs_exist stays False. Nothing is
                ' inserted and no success message is shown, but the details are still reloaded.
                If ac_exist And bs_exist Then
                    ' Operation type index 2 subtracts the amount, limited by credit; every other
                    ' type adds the amount to the previous balance.
                    If Me.ComboBox_sum_type.SelectedIndex <> 2 Then
                        balance_after_ = balance_before_ + CType(Me.TextBox_sum.Text, Double)
                    Else
                        ' Example: balance 50, credit 100, sum 30. Since 150 > 30, the new balance
                        ' is 20. With sum 200, 150 > 200 fails and the balance is set to -100, the
                        ' lowest the credit allows.
                        If (balance_before_ + credit) > CType(Me.TextBox_sum.Text, Double) Then
                            balance_after_ = balance_before_ - CType(Me.TextBox_sum.Text, Double)
                        Else
                            balance_after_ = -credit
                        End If
                    End If

                    ' The INSERT needs @account_id, which is already in the parameter collection
                    ' from the balance query; only the new values are added below.
                    mysqlcomd.CommandText = "INSERT INTO `history_changes_balance` (`amount`, `balance_before`, `balance_after`, `type`, `account_id`, `notes`) VALUES (@amount, @balance_before, @balance_after, @type, @account_id, @notes);"
                    mysqlcomd.Parameters.AddWithValue("@amount", Me.TextBox_sum.Text)
                    ' The balances are stored as text rounded to two decimals by Format, while
                    ' amount is passed exactly as typed.
                    mysqlcomd.Parameters.AddWithValue("@balance_before", Format(balance_before_, "0.00"))
                    mysqlcomd.Parameters.AddWithValue("@balance_after", Format(balance_after_, "0.00"))
                    mysqlcomd.Parameters.AddWithValue("@type", Me.ComboBox_sum_type.Text)
                    mysqlcomd.Parameters.AddWithValue("@notes", Me.TextBoxBalanceNotice.Text)
                    mysqlcomd.ExecuteNonQuery()
                    If gui_lang = "UA" Then
                        MsgBox("Операцію проведено успішно.")
                    End If
                    If gui_lang = "RU" Then
                        MsgBox("Операция проведена успешно.")
                    End If
                    If gui_lang = "EN" Then
                        MsgBox("Successfully.")
                    End If
                End If
                ' The account details are reloaded after the operation, or after an account whose
                ' history lookup found nothing.
                load_account_detals()
            Else
                If gui_lang = "UA" Then
                    MsgBox("Вкажіть обліковий запис!!!")
                End If
                If gui_lang = "RU" Then
                    MsgBox("Укажите учетную запись!!!")
                End If
                If gui_lang = "EN" Then
                    MsgBox("Select account!!!")
                End If
            End If
        Catch ex As Exception
            ' If a query fails, the last opened reader is closed so the shared connection can run
            ' later commands.
            If mysql_rdr IsNot Nothing Then mysql_rdr.Close()
            MsgBox(ex.Message)
        End Try
        elem_anable()
    End Sub

    Private Sub TextBox_sum_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_sum.Validating
        Try
            Dim output As Decimal
            ' The amount is parsed with the current culture and NumberStyles.Currency, which also
            ' accepts currency symbols and thousands separators.
            If Not Decimal.TryParse(TextBox_sum.Text, NumberStyles.Currency, Nothing, output) Then
                With TextBox_sum
                    ' HideSelection is turned off so the selected invalid text stays highlighted
                    ' while the message box has focus, then restored afterwards.
                    .HideSelection = False
                    .SelectAll()
                    If gui_lang = "UA" Then
                        MessageBox.Show("Введіть суму, використовуючи в якості роздільника крапку", "Невірний формат", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    If gui_lang = "RU" Then
                        MessageBox.Show("Введите сумму, испольуя в качестве разделителя точку", "Неверный формат", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    If gui_lang = "EN" Then
                        MessageBox.Show("Enter the amount using the separator point", "Wrong format", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    .HideSelection = True
                    ' Cancelling validation keeps focus in the text box until a parsable amount is
                    ' entered.
                    e.Cancel = True
                End With
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
