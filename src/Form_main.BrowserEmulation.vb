' Reads and writes the per-program browser emulation setting in the registry. The value is stored
' under the current user's feature-control key, named after this executable's file name. The
' automatic setter reads the installed major version from the local machine key and maps it to an
' enum member. It then passes that member to the explicit setter. A flags structure is also
' declared here.
Imports System.IO
Imports Microsoft.Win32

Partial Public Class Form_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Members are the DWORD values written to the registry. Default is never written: setting it
    ''' deletes the value instead.
    ''' </summary>
    Public Enum BrowserEmulationVersion
        [Default] = 0
        Version7 = &H1B58
        Version8 = &H1F40
        Version8Standards = &H22B8
        Version9 = &H2328
        Version9Standards = &H270F
        Version10 = &H2710
        Version10Standards = &H2711
        Version11 = &H2AF8
        Version11Edge = &H2AF9

    End Enum

    Public Class WBEmulator
        Private Const InternetExplorerRootKey As String = "Software\Microsoft\Internet Explorer"
        Private Const BrowserEmulationKey As String = InternetExplorerRootKey + "\Main\FeatureControl\FEATURE_BROWSER_EMULATION"
        Public Shared Function GetInternetExplorerMajorVersion() As Integer
            Dim result As Integer
            result = 0

            Try
                Using rk As RegistryKey = Registry.LocalMachine.OpenSubKey(InternetExplorerRootKey)

                If rk IsNot Nothing Then
                    ' svcVersion is preferred over Version. If both are missing, ToString on
                    ' Nothing throws, the bare Catch swallows it, and 0 is returned.
                    Dim value As String = If(rk.GetValue("svcVersion", Nothing), rk.GetValue("Version", Nothing)).ToString()
                    Dim index As Integer = value.IndexOf(".")

                    ' For example, "11.0.9600" gives index 2, so "11" is parsed to 11. A string
                    ' without a dot leaves result at 0.
                    If index <> -1 Then
                        Integer.TryParse(value.Substring(0, index), result)
                    End If
                End If
                End Using
            Catch generatedExceptionName As System.Security.SecurityException
            Catch generatedExceptionName As UnauthorizedAccessException
            Catch
            End Try

            Return result
        End Function
        Public Shared Function GetBrowserEmulationVersion() As BrowserEmulationVersion
            Dim val As BrowserEmulationVersion
            val = BrowserEmulationVersion.Default

            Try
                ' If the key does not exist, rk is Nothing and Default is returned, the same as
                ' when no value is set for this program.
                Using rk As RegistryKey = Registry.CurrentUser.OpenSubKey(BrowserEmulationKey, True)

                If rk IsNot Nothing Then
                    ' The value name is the file name of the running executable, taken from the
                    ' first command-line argument. This must match the name the setters use.
                    Dim program As String = Path.GetFileName(System.Environment.GetCommandLineArgs()(0))
                    Dim value As Object = rk.GetValue(program, Nothing)

                    If value IsNot Nothing Then
                        ' Any stored integer is cast, including ones that match no enum member.
                        val = CType(Convert.ToInt32(value), BrowserEmulationVersion)
                    End If
                End If
                End Using
            Catch generatedExceptionName As System.Security.SecurityException
            Catch generatedExceptionName As UnauthorizedAccessException
            Catch
            End Try

            Return val
        End Function
        ''' <summary>
        ''' Returns False when the key does not exist (it is never created) or on a security or
        ''' access exception. Other exceptions are not caught here and reach the caller.
        ''' </summary>
        Public Shared Function SetBrowserEmulationVersion(ByVal BEVersion As BrowserEmulationVersion) As Boolean
            Dim processed As Boolean = False

            Try
                Using rk As RegistryKey = Registry.CurrentUser.OpenSubKey(BrowserEmulationKey, True)

                If rk IsNot Nothing Then
                    Dim program As String = Path.GetFileName(System.Environment.GetCommandLineArgs()(0))

                    If BEVersion = BrowserEmulationVersion.Default Then
                        ' Passing False means a missing value does not throw.
                        rk.DeleteValue(program, False)
                    Else
                        rk.SetValue(program, CInt(BEVersion), RegistryValueKind.DWord)
                    End If

                    processed = True
                End If
                End Using
            Catch generatedExceptionName As System.Security.SecurityException
            Catch generatedExceptionName As UnauthorizedAccessException
            End Try

            Return processed
        End Function
        Public Shared Function SetBrowserEmulationVersion() As Boolean
            Dim ieVer As Integer = GetInternetExplorerMajorVersion()
            Dim BEVersion As BrowserEmulationVersion

            ' Any version of 11 or above maps to Version11. Versions 10, 9 and 8 map to their
            ' non-Standards members. Anything else, including the 0 returned on failure, falls to
            ' Version7.
            If ieVer >= 11 Then
                BEVersion = BrowserEmulationVersion.Version11
            Else

                Select Case ieVer
                    Case 10
                        BEVersion = BrowserEmulationVersion.Version10
                    Case 9
                        BEVersion = BrowserEmulationVersion.Version9
                    Case 8
                        BEVersion = BrowserEmulationVersion.Version8
                    Case Else
                        BEVersion = BrowserEmulationVersion.Version7
                End Select
            End If

            Return SetBrowserEmulationVersion(BEVersion)
        End Function
        Public Shared Function IsBrowserEmulationSet() As Boolean
            Return GetBrowserEmulationVersion() <> BrowserEmulationVersion.Default
        End Function
    End Class
    ''' <summary>
    ''' Plain Boolean flags, all False when the structure is created.
    ''' </summary>
    Public Structure user_profile_str
        Dim nariad As Boolean
        Dim notification As Boolean
        Dim obj As Boolean
        Dim admin As Boolean
        Dim report As Boolean
        Dim export As Boolean
        Dim map As Boolean
    End Structure

End Class
