' Stand-in for the WebView2 control (NuGet Microsoft.Web.WebView2), a web page renderer that does
' not run under Mono. It renders nothing: it keeps Source and writes each page it is sent to and
' each script it is given to standard output, so a run shows what the map page would receive.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Threading.Tasks
Imports System.Windows.Forms

Namespace Global.Microsoft.Web.WebView2.Core
    Public Class CoreWebView2Environment
    End Class
End Namespace

Namespace Global.Microsoft.Web.WebView2.WinForms
    Public Class CoreWebView2CreationProperties
    End Class

    Public Class WebView2
        Inherits Control
        Implements ISupportInitialize

        Private _source As Uri

        Public Property CreationProperties As CoreWebView2CreationProperties
        Public Property DefaultBackgroundColor As Color
        Public Property ZoomFactor As Double = 1.0

        Public Property Source As Uri
            Get
                Return _source
            End Get
            Set(value As Uri)
                _source = value
                Console.WriteLine("WebView2 page: " & value.ToString())
            End Set
        End Property

        Public Sub Reload()
            Console.WriteLine("WebView2 page: " & If(_source Is Nothing, "", _source.ToString()))
        End Sub

        Public Function ExecuteScriptAsync(script As String) As Task(Of String)
            Console.WriteLine("WebView2 script: " & script)
            Return Task.FromResult("null")
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
