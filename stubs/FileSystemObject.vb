' Stand-in for the COM class Scripting.FileSystemObject, which does not exist where the program
' runs under Mono: CreateObject("Scripting.FileSystemObject") finds this class by its ProgId. Only
' the members the program calls, doing the file work with System.IO.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject
    Public Function GetAbsolutePathName(path As String) As String
        Return IO.Path.GetFullPath(path)
    End Function

    ''' <summary>Creates the file, or empties it. The stream returned holds no handle on it.</summary>
    Public Function CreateTextFile(path As String) As TextStream
        File.WriteAllText(path, "")
        Return New TextStream(path, Encoding.Default)
    End Function

    Public Function GetFile(path As String) As FileItem
        If Not File.Exists(path) Then Throw New FileNotFoundException("File not found", path)
        Return New FileItem(path)
    End Function

    Public Class FileItem
        Private ReadOnly path As String

        Public Sub New(path As String)
            Me.path = path
        End Sub

        ''' <summary>The program opens with mode 8 (append) and format -2 (the system default encoding).</summary>
        Public Function OpenAsTextStream(mode As Integer, format As Integer) As TextStream
            Return New TextStream(path, Encoding.Default)
        End Function
    End Class

    ''' <summary>Appends each Write to the end of the file.</summary>
    Public Class TextStream
        Private ReadOnly path As String
        Private ReadOnly encoding As Encoding

        Public Sub New(path As String, encoding As Encoding)
            Me.path = path
            Me.encoding = encoding
        End Sub

        Public Sub Write(text As String)
            File.AppendAllText(path, text, encoding)
        End Sub

        Public Sub Close()
        End Sub
    End Class
End Class
