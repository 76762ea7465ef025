' Shows a chart in a window that resizes with the form, with titles set from the main form's
' language code. The chart can be saved as a PNG whose default name comes from the current time.
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Public Class Form_sensor_detals

    Const FORM_WIDTH As Integer = 1050
    ''' <summary>
    ''' The chart keeps a 40 px width margin and a 100 px height margin from the form, taken from
    ''' these minimums.
    ''' </summary>
    Const FORM_WIDTH_MIN As Integer = 750
    Const FORM_HEIGHT As Integer = 470
    Const FORM_HEIGHT_MIN As Integer = 170

    Const GRAF_HEIGHT As Integer = 370
    Const GRAF_HEIGHT_MIN As Integer = 70
    Const GRAF_WIDTH As Integer = 1010
    Const GRAF_WIDTH_MIN As Integer = 710

    Const BUTTON_POSITION As Integer = GRAF_HEIGHT + 30

    Private Sub Button_save_object_Click(sender As Object, e As EventArgs) Handles Button_save_object.Click
        Try
            ' The current-culture date text may hold ':', '/', spaces or dots, and ':' and '/' are
            ' not allowed in a file name.
            Dim t_name As String = Replace(Date.Now, ":", "-")
            t_name = Replace(t_name, "/", "-")
            t_name = Replace(t_name, " ", "-")
            ' Dots are replaced too, so the only dot left in the name is the one before the .png
            ' extension.
            t_name = Replace(t_name, ".", "-")
            t_name = "Graph_" & t_name
            SaveFileDialog1.Filter = "Рисунок (*.png)|*.png"
            SaveFileDialog1.FileName = t_name
            SaveFileDialog1.InitialDirectory = Application.StartupPath
            If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim filepath As String = SaveFileDialog1.FileName
                ' Any existing file at the chosen path is removed first so the new image replaces
                ' it.
                If System.IO.File.Exists(filepath) Then System.IO.File.Delete(filepath)
                Chart1.SaveImage(filepath, ChartImageFormat.Png)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Form_object_detals_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            TopMost = False
            ' The language checks are independent, and an unknown code leaves the designer's texts
            ' unchanged.
            If Form_main.gui_lang = "UA" Then
                Me.Text = "Графік"
                Button_save_object.Text = "Зберегти як малюнок"
            End If
            If Form_main.gui_lang = "RU" Then
                Me.Text = "График"
                Button_save_object.Text = "Сохранить как рисунок"
            End If
            If Form_main.gui_lang = "EN" Then
                Me.Text = "Graph"
                Button_save_object.Text = "Save as image"
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Form_object_detals_resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Try
            If Me.Height > FORM_HEIGHT_MIN Then
                ' For a form height of 470 the chart is 70 + 470 - 170 = 370, and the button sits
                ' at y 400.
                Chart1.Height = GRAF_HEIGHT_MIN + Me.Height - FORM_HEIGHT_MIN
                Button_save_object.Location = New Point(12, Me.Height - 70)
            Else
                ' At or below the minimum height, the chart and button stop moving and stay at
                ' fixed values.
                Chart1.Height = GRAF_HEIGHT_MIN
                Button_save_object.Location = New Point(12, 100)
            End If

            If Me.Width > FORM_WIDTH_MIN Then
                ' For a form width of 1050 the chart is 710 + 1050 - 750 = 1010.
                Chart1.Width = GRAF_WIDTH_MIN + Me.Width - FORM_WIDTH_MIN
            Else
                Chart1.Width = GRAF_WIDTH_MIN
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

End Class
