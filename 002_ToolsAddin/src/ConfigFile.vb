Option Explicit On

Imports Microsoft.Win32

' Global: a top-level namespace, not ToolsAddin.INIFileInteropVB, so that
' "Imports INIFileInteropVB" (mod_Commands.vb) resolves; file Imports ignore the root namespace.
Namespace Global.INIFileInteropVB

    ''' <summary>
    ''' Configuration strings kept in the registry under "Software\&lt;Key&gt;" of CurrentUser or
    ''' LocalMachine. Under Mono the registry is Mono's own file store (~/.mono/registry).
    ''' </summary>
    Public Class ConfigFile

        Public Enum ConfigMode
            ConfigModeRegistry
        End Enum

        Private _Root As RegistryKey = Registry.CurrentUser

        ''' <summary>
        ''' RootName is "CurrentUser" or "LocalMachine"; anything else means CurrentUser. The
        ''' registry is the only mode.
        ''' </summary>
        Public Sub InitConfigMode(ByVal Mode As ConfigMode, ByVal RootName As String)
            If RootName = "LocalMachine" Then
                _Root = Registry.LocalMachine
            Else
                _Root = Registry.CurrentUser
            End If
        End Sub

        ''' <summary>
        ''' Returns DefaultValue when the key or the value does not exist.
        ''' </summary>
        Public Function GetConfigString(ByVal Key As String, ByVal ValueName As String, ByVal DefaultValue As String) As String
            Using RegKey As RegistryKey = _Root.OpenSubKey("Software\" & Key)
                If RegKey Is Nothing Then Return DefaultValue
                Return CStr(RegKey.GetValue(ValueName, DefaultValue))
            End Using
        End Function

        ''' <summary>
        ''' Creates the key when needed. Returns False when it cannot be written, e.g. LocalMachine
        ''' without administrator rights.
        ''' </summary>
        Public Function SetConfigString(ByVal Key As String, ByVal ValueName As String, ByVal Value As String) As Boolean
            Try
                Using RegKey As RegistryKey = _Root.CreateSubKey("Software\" & Key)
                    RegKey.SetValue(ValueName, Value)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
