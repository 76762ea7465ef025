''' <summary>
''' Opens the address held in Form_main.url_server with the system's default handler when the link
''' label is clicked, and shows any failure's message in a box.
''' </summary>
Public Class AboutBox_about

    'Обработчик 'перейти по ссылке' - web-страница производителя
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            System.Diagnostics.Process.Start(Form_main.url_server)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
