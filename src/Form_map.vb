' Loads a local map file into the embedded browser, but only when the main form's map-type
' selection is index 1.
Imports System.Windows.Forms

Public Class Form_map
    Dim f
    Dim fs
    Dim ts
    Dim f_r_name As String

    Private Sub Form_map_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            fs = CreateObject("Scripting.FileSystemObject")

            If Form_main.ComboBox_map_type.SelectedIndex = 1 Then

                f_r_name = fs.GetAbsolutePathName(Form_main.GOOGLE_FILE_)
                ' Uri needs an absolute path here, and any failure is silently ignored by the
                ' empty Catch.
                WebBrowser1.Navigate(New Uri(f_r_name))

            End If

        Catch ex As Exception

        End Try
    End Sub
End Class
