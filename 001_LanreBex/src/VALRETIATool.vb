' Connects the tool to its host through two interface classes: one reports the tool's identity and
' its localized name and description, the other sets up and runs the commands. InitializeTool must
' come first. It stores the application, decides from the host version whether commands are
' unlocked, and loads the language file. It then fills per-command arrays indexed by command
' number, registers both commands for one environment, and creates the options and the
' ClsToolCommands instance. The host then reads those arrays through the Get methods, StartCommand
' hands language, options and application to ClsToolCommands before starting a command, and
' TerminateTool saves user option changes and clears the arrays.
Imports SolidEdgeFramework
Imports VALRETIATool.VALRETIAToolInterfaces
Imports System.IO
Imports System.Windows.Forms
Imports System.Windows.Forms.Form
Imports System.Xml.Serialization
Imports System.Drawing
Imports System.Collections.ObjectModel

Public Class VALRETIAToolInfo
    Implements IPBUToolInfo

    ''' <summary>
    ''' These start as the built-in constants and are replaced by localized texts once a language
    ''' file loads without error.
    ''' </summary>
    Private m_ToolName As String = MY_NAME
    Private m_ToolDescription As String = MY_DESC
    Private m_Nls As NLS
    Private m_culture As String

    ''' <summary>
    ''' The first call creates the NLS object and loads the default language; later calls only
    ''' return the cached culture.
    ''' </summary>
    Public Function GetLanguage() As String Implements IPBUToolInfo.GetLanguage
        If m_Nls Is Nothing Then
            m_Nls = New NLS
            m_culture = SetMyLanguage(MY_TOOL_DEFAULT_LANGUAGE)
        End If
        Return m_culture
    End Function
    ''' <summary>
    ''' Unlike GetLanguage, this reloads the language on every call.
    ''' </summary>
    Public Sub SetLanguage(ByVal Language As String) Implements IPBUToolInfo.SetLanguage
        If m_Nls Is Nothing Then
            m_Nls = New NLS
        End If
        m_culture = SetMyLanguage(Language)

    End Sub
    Public Function GetToolShortName() As String Implements IPBUToolInfo.GetToolShortName
        Return MY_SHORT_NAME

    End Function
    Public Function GetToolName() As String Implements IPBUToolInfo.GetToolName
        Return m_ToolName

    End Function
    Public Function GetToolDescription() As String Implements IPBUToolInfo.GetToolDescription
        Return m_ToolDescription

    End Function
    Public Function GetToolIndex() As Integer Implements IPBUToolInfo.GetToolIndex
        Return MY_TOOL_INDEX

    End Function
    Public Function GetToolKey() As String Implements IPBUToolInfo.GetToolKey
        Return MY_TOOL_UID

    End Function
    Public Function GetToolSEVersion() As Integer Implements IPBUToolInfo.GetToolSEVersion
        Return MY_SE_VERSION

    End Function
#Region "NLS"
    Private Function SetMyLanguage(ByVal Culture As String) As String

        m_Nls.LangFilePath = ""
        m_Nls.AppName = MY_SHORT_NAME

        ' Language files are looked up through GetLanguageSource, next to the assembly or beside
        ' its parent for a tools debug folder.
        m_Nls.LangFilePath = GetLanguageSource(My.Application.Info.DirectoryPath)
        m_Nls.Language = Culture

        Dim tip As String
        Dim ErrorCode As Integer

        Dim ret As String = m_Nls.Language

        ' On a load error, a non-default culture is retried with the default. The result is then
        ' the default on success, or an empty string if that fails too. If the default itself
        ' failed, ret keeps the value read above. Tool name and description are re-read only on
        ' the success path.
        If Not m_Nls.LastError = "" Then
            MsgBox("Language file error: " & m_Nls.LastError, MsgBoxStyle.Exclamation, MY_NAME)
            If Culture <> MY_TOOL_DEFAULT_LANGUAGE Then
                m_Nls.Language = MY_TOOL_DEFAULT_LANGUAGE
                If Not m_Nls.LastError = "" Then
                    MsgBox("Language file error: " & m_Nls.LastError, MsgBoxStyle.Exclamation, MY_NAME)
                    ret = ""
                Else
                    ret = MY_TOOL_DEFAULT_LANGUAGE
                End If
            End If
        Else
            tip = "VALRETIATool.ToolName"
            m_ToolName = m_Nls.GetNLString(tip, ErrorCode)
            ' An ErrorCode above 0 means the key could not be used, so the built-in constant is
            ' kept.
            If ErrorCode > 0 Then
                m_ToolName = MY_NAME
            End If
            tip = "VALRETIATool.ToolDesc"
            m_ToolDescription = m_Nls.GetNLString(tip, ErrorCode)
            If ErrorCode > 0 Then
                m_ToolDescription = MY_DESC
            End If

        End If

        Return ret

    End Function
    ''' <summary>
    ''' Codes 1 to 3 get specific texts; any other non-zero code shows an empty message. FoundError
    ''' is only ever set, never cleared, so it stays true once any lookup in a sequence fails.
    ''' </summary>
    Private Sub ShowLangFileError(ByVal RC As Integer, ByVal Tip As String, ByRef FoundError As Boolean)
        Dim ErrMsg As String = ""

        If RC <> 0 Then
            If RC = 1 Then
                ErrMsg = "Key: " & Tip & " not found"
            ElseIf RC = 2 Then
                ErrMsg = "Substitute error: " & Tip
            ElseIf RC = 3 Then
                ErrMsg = "Value error: " & Tip
            End If
            MsgBox(ErrMsg, MsgBoxStyle.Exclamation, MY_NAME)
            FoundError = True
        End If

    End Sub
#End Region
End Class

Public Class VALRETIATool
    Implements IPBUTool
    ''' <summary>
    ''' Stays false when the host version check fails; StartCommand then does nothing and
    ''' GetUpdatedUICommand reports 0.
    ''' </summary>
    Private m_CommandsUnlocked As Boolean = False
    ''' <summary>
    ''' Parallel arrays indexed by command number, filled from the language file in InitializeTool.
    ''' </summary>
    Private m_CommandTexts(MY_TOOL_COMMAND_COUNT - 1) As String
    Private m_CommandDescriptions(MY_TOOL_COMMAND_COUNT - 1) As String
    Private m_CommandGroups(MY_TOOL_COMMAND_COUNT - 1) As String
    Private m_CommandIcons(MY_TOOL_COMMAND_COUNT - 1) As String
    Private m_CommandStyles(MY_TOOL_COMMAND_COUNT - 1) As Integer

    'All environments tools are working in
    Private Structure strucEnvCommands
        Friend EnvCatid As String
        Friend CommandIdxs As Collection(Of Integer)
    End Structure
    ''' <summary>
    ''' Declared with two entries but reset to one entry in InitializeTool.
    ''' </summary>
    Private m_Environments(MY_TOOL_COMMAND_COUNT - 1) As strucEnvCommands

    Private m_SEApplication As SolidEdgeFramework.Application
    Private m_MyCommands As ClsToolCommands
    Private m_Nls As NLS
    Private m_culture As String
    Private m_ToolOptions As ClsOptions
    Private SE_Teamcenter As Object
#Region "Region Interface"
    Public Function InitializeTool(ByVal Language As String, ByRef SEAppl As Object) As Boolean Implements IPBUTool.InitializeTool

        Dim RetVal As Boolean = False

        Try
            ' Any failure while taking the application or setting its timeouts is ignored; if no
            ' application could be stored, commands are unlocked without a version check.
            m_SEApplication = SEAppl
            m_SEApplication.SetOLERequestPendingTimeout(60000)
            m_SEApplication.SetOLEServerBusyTimeout(60000)
        Catch ex As Exception

        End Try

        If m_SEApplication Is Nothing Then
            m_CommandsUnlocked = True
        Else
            'Find out if current version is compatible
            m_CommandsUnlocked = CheckSEVersion(m_SEApplication, MY_SE_VERSION)
        End If
        'Manage language
        If m_Nls Is Nothing Then
            m_Nls = New NLS
        End If
        ' Without a language argument the default culture is used.
        If Language = "" Then
            m_culture = MY_TOOL_DEFAULT_LANGUAGE
        Else
            m_culture = Language
        End If
        ' RetVal true marks an error. The lookups below can only add errors, and the final result
        ' is true only when none occurred and commands are unlocked.
        If SetMyLanguage(m_culture) = "" Then
            RetVal = True
        End If

        ' Options are created regardless of the version check, so TerminateTool has an object to
        ' save even when commands are locked.
        m_ToolOptions = New ClsOptions

        'Manage commandinfo
        Dim tip As String
        Dim ErrorCode As Integer

        'Command 0:
        tip = "Cmd1.CmdText"
        ' Language keys Cmd1 and Cmd2 fill array slots 0 and 1.
        m_CommandTexts(0) = m_Nls.GetNLString(tip, ErrorCode)
        ShowLangFileError(ErrorCode, tip, RetVal)
        tip = "Cmd1.CmdDesc"
        m_CommandDescriptions(0) = m_Nls.GetNLString(tip, ErrorCode)
        ShowLangFileError(ErrorCode, tip, RetVal)
        tip = "Cmd1.CmdGroup"
        m_CommandGroups(0) = m_Nls.GetNLString(tip, ErrorCode)
        ShowLangFileError(ErrorCode, tip, RetVal)
        tip = "Cmd1.CmdIcon"
        m_CommandIcons(0) = m_Nls.GetNLString(tip, ErrorCode)
        ShowLangFileError(ErrorCode, tip, RetVal)
        tip = "Cmd1.CmdStyle"
        m_CommandStyles(0) = m_Nls.GetNLInt(tip, ErrorCode)
        ShowLangFileError(ErrorCode, tip, RetVal)

        'Command 1:
        tip = "Cmd2.CmdText"
        m_CommandTexts(1) = m_Nls.GetNLString(tip, ErrorCode)
        ShowLangFileError(ErrorCode, tip, RetVal)
        tip = "Cmd2.CmdDesc"
        m_CommandDescriptions(1) = m_Nls.GetNLString(tip, ErrorCode)
        ShowLangFileError(ErrorCode, tip, RetVal)
        tip = "Cmd2.CmdGroup"
        m_CommandGroups(1) = m_Nls.GetNLString(tip, ErrorCode)
        ShowLangFileError(ErrorCode, tip, RetVal)
        tip = "Cmd2.CmdIcon"
        m_CommandIcons(1) = m_Nls.GetNLString(tip, ErrorCode)
        ShowLangFileError(ErrorCode, tip, RetVal)
        tip = "Cmd2.CmdStyle"
        m_CommandStyles(1) = m_Nls.GetNLInt(tip, ErrorCode)
        ShowLangFileError(ErrorCode, tip, RetVal)

        ' The environment id is stored lower-case because GetEnvironmentCommands compares it with
        ' the lower-cased argument.
        ReDim m_Environments(0 To 0) 'always init in all environments
        m_Environments(0).EnvCatid = "{08244193-B78D-11d2-9216-00C04F79BE98}".ToLower()
        'These commands are init in all environments:
        m_Environments(0).CommandIdxs = New Collection(Of Integer) From {0, 1}

        ' m_MyCommands is created here only when unlocked; GetUpdatedUICommand reads it only under
        ' that same condition.
        If m_CommandsUnlocked Then
            m_MyCommands = New ClsToolCommands
        End If

        Return (Not RetVal) And m_CommandsUnlocked

    End Function
    Public Function TerminateTool() As Boolean Implements IPBUTool.TerminateTool

        ' Options are saved before anything is cleared; m_ToolOptions is created in
        ' InitializeTool, so that must have run.
        m_ToolOptions.SaveUserChanges()
        m_CommandTexts = Nothing
        m_CommandDescriptions = Nothing
        m_CommandGroups = Nothing
        m_CommandIcons = Nothing
        m_CommandStyles = Nothing
        For i As Integer = 0 To m_Environments.Length - 1
            m_Environments(i).CommandIdxs = Nothing
        Next
        m_Environments = Nothing
        m_Nls = Nothing
        m_SEApplication = Nothing
        m_MyCommands = Nothing
        Return True

    End Function
    Public Function GetCommandCount() As Integer Implements IPBUTool.GetCommandCount
        ' After TerminateTool the array is Nothing and the count is 0; otherwise it equals
        ' MY_TOOL_COMMAND_COUNT.
        If m_CommandTexts Is Nothing Then
            Return 0
        Else
            Return m_CommandTexts.Length
        End If

    End Function
    ''' <summary>
    ''' i indexes the arrays directly, so it must be 0 or 1 and InitializeTool must have filled
    ''' them.
    ''' </summary>
    Public Function GetCommandText(ByVal i As Short) As String Implements IPBUTool.GetCommandText
        Return m_CommandTexts(i)

    End Function
    Public Function GetCommandDescription(ByVal i As Short) As String Implements IPBUTool.GetCommandDescription
        Return m_CommandDescriptions(i)

    End Function
    Public Function GetCommandGroup(ByVal i As Short) As String Implements IPBUTool.GetCommandGroup
        Return m_CommandGroups(i)

    End Function
    Public Function GetCommandIconFile(ByVal i As Short) As String Implements IPBUTool.GetCommandIconFile
        Return m_CommandIcons(i)

    End Function
    Public Function GetCommandStyle(ByVal i As Short) As Integer Implements IPBUTool.GetCommandStyle
        Return m_CommandStyles(i)

    End Function
    Public Sub StartCommand(ByVal CmdIndex As Short, ByRef SEDocument As Object) Implements IPBUTool.StartCommand

        If m_CommandsUnlocked Then
            ' Indices beyond the command count are ignored without a message.
            If CmdIndex >= MY_TOOL_COMMAND_COUNT Then
                Exit Sub
            End If

            If SEDocument Is Nothing Then
                MsgBox("Keine Referenz auf SE Dokument")
            Else

                ' Language, options and application are passed again on each start, so
                ' ClsToolCommands works with this tool's current ones.
                If m_MyCommands Is Nothing Then
                    m_MyCommands = New ClsToolCommands
                End If
                m_MyCommands.NLS = m_Nls
                m_MyCommands.Options = m_ToolOptions
                m_MyCommands.SEApplication = m_SEApplication
                m_MyCommands.StartCommand(CmdIndex)
            End If
        Else

        End If

    End Sub
    Public Function GetUpdatedUICommand(ByVal i As Short) As Integer Implements IPBUTool.GetUpdatedUICommand
        If m_CommandsUnlocked Then
            ' 1 is returned unless TestActivation asks ClsToolCommands for a per-command value;
            ' locked commands always get 0.
            Dim CommandActivation As Integer = 1

            If m_MyCommands.TestActivation Then

                CommandActivation = m_MyCommands.GetActivation(i, m_SEApplication)

            End If

            GetUpdatedUICommand = CommandActivation
        Else
            GetUpdatedUICommand = 0
        End If
    End Function

    ''' <summary>
    ''' Matching is case-insensitive; an unknown id returns Nothing, not an empty collection.
    ''' </summary>
    Public Function GetEnvironmentCommands(ByVal EnvCatid As String) As Collection(Of Integer) Implements IPBUTool.GetEnvironmentCommands
        Dim Retval As Collection(Of Integer) = Nothing

        For i As Integer = 0 To m_Environments.Length - 1
            If EnvCatid.ToLower = m_Environments(i).EnvCatid Then
                Retval = m_Environments(i).CommandIdxs
                Exit For
            End If
        Next i

        Return Retval


    End Function

#End Region
    '''<summary>
    ''' check Solid Edge Version
    '''</summary>
    Private Function CheckSEVersion(ByVal Application As SolidEdgeFramework.Application, ByVal TestVersion As Integer) As Boolean
        Dim SEVersion As String
        Dim Versionen() As String

        Dim RetVal As Boolean = False

        If TestVersion = 0 Then
            Return True
        Else
            If Application Is Nothing Then
                RetVal = False
            Else

                'Find out if current version is compatible
                'can handle versions as number and as ´string

                SEVersion = Application.Version
                'split up the string into its three main parts (1, x, y)
                Versionen = SEVersion.Split(".")
                'check main version only
                RetVal = CInt(Versionen(0)) = TestVersion

            End If

        End If
        Return RetVal

    End Function
#Region "NLS"
    ''' <summary>
    ''' Unlike VALRETIAToolInfo, this version falls back to the default without a message.
    ''' InitializeTool treats an empty result as failure.
    ''' </summary>
    Private Function SetMyLanguage(ByVal Culture As String) As String

        m_Nls.LangFilePath = ""
        m_Nls.AppName = MY_SHORT_NAME
        m_Nls.LangFilePath = GetLanguageSource(My.Application.Info.DirectoryPath)
        m_Nls.Language = Culture
        ' The default is tried once more even when it was the culture that just failed.
        If Not m_Nls.LastError = "" Then
            m_Nls.Language = MY_TOOL_DEFAULT_LANGUAGE
        End If

        Return m_Nls.Language

    End Function
    ''' <summary>
    ''' Same codes as in VALRETIAToolInfo, but the caption uses the short name.
    ''' </summary>
    Private Sub ShowLangFileError(ByVal RC As Integer, ByVal Tip As String, ByRef FoundError As Boolean)
        Dim ErrMsg As String = ""

        If RC <> 0 Then
            If RC = 1 Then
                ErrMsg = "Key: " & Tip & " not found"
            ElseIf RC = 2 Then
                ErrMsg = "Substitute error: " & Tip
            ElseIf RC = 3 Then
                ErrMsg = "Value error: " & Tip
            End If
            MsgBox(ErrMsg, MsgBoxStyle.Exclamation, MY_SHORT_NAME)
            FoundError = True
        End If

    End Sub
#End Region

End Class
