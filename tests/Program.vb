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

    <STAThread>
    Function Main(args As String()) As Integer
        Dim watcher As New Timer With {.Interval = 50}
        AddHandler watcher.Tick, AddressOf AnswerDialogs
        watcher.Start()

        Run("job 3: the login language relabels the dialog, is kept and sets the link", AddressOf LoginTests.LanguageRelabelsAndIsKept)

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
            ElseIf TypeOf f Is LoginForm1 AndAlso f.Modal AndAlso f.Visible Then
                OnLogin?.Invoke(DirectCast(f, LoginForm1))
                DirectCast(f, LoginForm1).OK.PerformClick()
            End If
        Next
    End Sub
End Module
