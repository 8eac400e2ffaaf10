' Holds the add-in's shared command state and the routines that fill it and dispatch from it.
' InitCommands must run first: it reads the culture and test-mode flag from the current user's
' registry, then creates the tool collection, NLS texts, logger and environment list, and locates
' the release notes help. GenerateEnvironmentCommands then fills per-command arrays for one
' environment, some in this module and some on the environment entry, all sharing one index.
' CallToolCommand and UpdateToolCommand split a combined id (tool × 100 + command) back into tool
' and command and forward to that tool. TerminateCommands shuts down the initialised tools.
Imports System.Runtime.InteropServices
Imports System.IO
Imports SolidEdgeFramework
Imports log4net
Imports System.Reflection
Imports INIFileInteropVB.INIFile
Imports SolidEdgeInstallData
Imports INIFileInteropVB

Module mod_Commands

    ''' <summary>
    ''' Each command's internal name in m_CommandText starts with this prefix, followed by the tool
    ''' short name and a two-digit command number.
    ''' </summary>
    Private Const ADDIN_CMD_NAME = "PBU_TOOLS"
    ''' <summary>
    ''' GetReleaseNotesHelp searches for this prefix followed by a number and ".chm".
    ''' </summary>
    Private Const HELP_FILE_NAME = "ReleaseInfo106."
    ''' <summary>
    ''' Relative to the add-in directory; GetIconPath uses it when a tool's own icon file is
    ''' missing.
    ''' </summary>
    Private Const DEFAULT_ICON = "\Images\Wolke.png"

    Friend m_AddinTools As SEAddinTools
    Friend m_NLS As NLS
    Friend m_ReleasenotesHelpFile As String

    'Enviroment Infos
    Friend m_Environments As cEnvironmentInfos
    ''' <summary>
    ''' These three arrays share their index with the environment's CommandIds and are rebuilt on
    ''' every GenerateEnvironmentCommands call, so they only describe the environment generated
    ''' last.
    ''' </summary>
    Friend m_CommandText() As String
    Friend m_CommandHelpFile() As String
    Friend m_CommandHelpIndex() As Integer

    Private m_Culture As String = ""
    Private logger As ILog

    Private Const REG_KEY_TOOLS_BASE = "PBU\SE Tools"
    Private Const REG_STD_CULTURE = "DefaultCulture"
    Private Const REG_TEST_MODE = "AddinTest"

    '------------------------------------------------------------------------
    '------------------ die Environments hier anpassen!
    '------------------------------------------------------------------------
    Friend Sub GetMyEnvironments(ByRef myEnvironments As cEnvironmentInfos)
        ' ByRef, so any previous instance held by the caller is replaced.
        myEnvironments = New cEnvironmentInfos

        With myEnvironments
            ' The GUIDs are lowercased, matching the lowercase form GenerateEnvironmentCommands
            ' uses when looking up an environment.
            .AddEnvironment("Part", "{26618396-09D6-11d1-BA07-080036230602}".ToLower)
            .AddEnvironment("Sync Part", "{d9b0bb85-3a6c-4086-a0bb-88a1aad57a58}".ToLower)
            .AddEnvironment("Assembly", "{26618395-09D6-11d1-BA07-080036230602}".ToLower)
            .AddEnvironment("Sync Assembly", "{2C3C2A72-3A4A-471d-98B5-E3A8CFA4A2BF}".ToLower)
            .AddEnvironment("SheetMetal", "{26618398-09D6-11d1-BA07-080036230602}".ToLower)
            .AddEnvironment("Sync SheetMetal", "{9CBF2809-FF80-4dbc-98F2-B82DABF3530F}".ToLower)
            .AddEnvironment("Profile", "{26618397-09D6-11d1-BA07-080036230602}".ToLower)
            .AddEnvironment("Draft", "{08244193-B78D-11d2-9216-00C04F79BE98}".ToLower)
            .AddEnvironment("Layout", "{27B34941-FFCD-4768-9102-0B6698656CEA}".ToLower)
            .AddEnvironment("Sketch", "{0DDABC90-125E-4cfe-9CB7-DC97FB74CCF4}".ToLower)
            .AddEnvironment("Profile Hole", "{0D5CC5F7-5BA3-4d2f-B6A9-31D9B401FE30}".ToLower)
            .AddEnvironment("Drawing View Edit", "{8DBC3B5F-02D6-4241-BE96-B12EAF83FAE6}".ToLower)
            .AddEnvironment("2D Model", "{F6031120-7D99-48a7-95FC-EEE8038D7996}".ToLower)
            .AddEnvironment("Edit Block View", "{892A1CDA-12AE-4619-BB69-C5156C929832}".ToLower)

        End With
    End Sub

    Sub InitCommands(ByVal CurrentSeVersion As Integer, ByVal SEAppl As SolidEdgeFramework.Application)
        Dim strLang As String
        Dim dgbModus As Boolean

        strLang = ""
        ' The culture must be known before NLS is created below, since NLS is built with it.
        m_Culture = GetLanguage(strLang)
        dgbModus = GetTestMode()

        'Load the Tools
        m_AddinTools = New SEAddinTools
        m_AddinTools.SEVersion = CurrentSeVersion
        m_AddinTools.ToolPath = My.Application.Info.DirectoryPath

        'Language stuff
        m_NLS = New NLS("PBUToolsAddin", m_Culture, My.Application.Info.DirectoryPath & "\Languages")

        logger = LogManager.GetLogger(MethodBase.GetCurrentMethod.DeclaringType)

        ' Only this logger's level is raised to Debug; without test mode it keeps its configured
        ' level.
        If dgbModus Then
            Dim logger2 As log4net.Repository.Hierarchy.Logger
            logger2 = logger.Logger
            logger2.Level = log4net.Core.Level.Debug
        End If

        logger.Info("Addin for Solid Edge V" & CStr(m_AddinTools.SEVersion) & " (" & My.Application.Info.Version.ToString & " )")

        logger.Debug(strLang)
        logger.Info("Using language: " & m_Culture)

        'Enviroments initialisieren
        GetMyEnvironments(m_Environments)

        'add the tools
        m_AddinTools.GetPBUSETools(SEAppl, m_Culture, m_NLS, dgbModus)

        'Release Notes
        m_ReleasenotesHelpFile = GetReleaseNotesHelp(m_AddinTools.HelpPath)

        ' Runs last, after the tools have been loaded and the help path has been resolved.
        m_Environments.SetupEnvironments()
    End Sub

    ''' <summary>
    ''' Gibt true zurück wenn min. 1 Commands angezeigt werden können, sonst false!
    ''' </summary>
    Function GenerateEnvironmentCommands(ByVal CurrentEnvironment As String) As Boolean
        Dim i As Integer
        Dim intA As Integer
        Dim strTemp As String
        Dim UpperCommand As Integer
        Dim bCMDfound As Boolean

        Dim ToolID As Integer
        Dim ToolCommandID As Short
        Dim CommandInd As Integer

        ' For an unknown environment nothing is resized, the previous arrays stay as they were,
        ' and the function returns False.
        bCMDfound = m_Environments.ContainsKey(CurrentEnvironment.ToLower)
        CommandInd = 0

        If bCMDfound Then
            With m_Environments.Item(CurrentEnvironment.ToLower)
                ' When CommandCount is 0 this is -1, and ReDim(-1) produces empty arrays.
                UpperCommand = .CommandCount - 1
                ReDim m_CommandText(UpperCommand)
                ReDim m_CommandHelpFile(UpperCommand)
                ReDim m_CommandHelpIndex(UpperCommand)

                ReDim .CommandIcons(UpperCommand)
                ReDim .CommandStyles(UpperCommand)
                ReDim .CommandIds(UpperCommand)
                ReDim .SECommandIds(UpperCommand)
                ReDim .Buttons(UpperCommand)
                ReDim .GroupNames(UpperCommand)

                ' CommandInd keeps counting across all groups in order. The CmdList counts of all
                ' groups together must not exceed CommandCount, or the array writes go out of
                ' range.
                For i = 0 To .Groups.Count - 1
                    For intA = 0 To .Groups.Values(i).CmdList.Count - 1
                        .GroupNames(CommandInd) = .Groups.Values(i).GroupName

                        .CommandIds(CommandInd) = .Groups.Values(i).CmdList.Values(intA).CombinedID
                        ' SECommandIds start out as copies of the combined ids.
                        .SECommandIds(CommandInd) = .CommandIds(CommandInd)

                        ToolID = .Groups.Values(i).CmdList(intA).ToolID
                        ToolCommandID = .Groups.Values(i).CmdList(intA).CommandID

                        ' Example: tool short name "XY" and command 3 give "PBU_TOOLSXY03", a line
                        ' feed, then the command name. Format pads to two digits, matching the Mod
                        ' 100 split in CommandByKey.
                        m_CommandText(CommandInd) = ADDIN_CMD_NAME & m_AddinTools.Item(ToolID).ToolShortName & Format(ToolCommandID, "00") & vbLf & m_AddinTools.Item(ToolID).Commands(ToolCommandID)

                        'Prüfen, ob der Text Zeilenumbrüche enthält
                        strTemp = m_AddinTools.Item(ToolID).Descriptions(ToolCommandID)
                        ' Both branches append the description. Only a single-line description
                        ' also gets the command name appended again as a further line.
                        If strTemp.Contains(vbLf) Then
                            m_CommandText(CommandInd) = m_CommandText(CommandInd) & vbLf & strTemp
                        Else
                            m_CommandText(CommandInd) = m_CommandText(CommandInd) & vbLf & strTemp
                            m_CommandText(CommandInd) = m_CommandText(CommandInd) & vbLf & m_AddinTools.Item(ToolID).Commands(ToolCommandID)
                        End If

                        .CommandIcons(CommandInd) = GetIconPath(m_AddinTools.Item(ToolID).Icons(ToolCommandID))

                        .CommandStyles(CommandInd) = m_AddinTools.Item(ToolID).CommandStyles(ToolCommandID)

                        'Help infos
                        m_CommandHelpFile(CommandInd) = m_AddinTools.Item(ToolID).ToolHelpFile
                        ' The help index is one-based, so command 0 maps to help topic 1.
                        m_CommandHelpIndex(CommandInd) = ToolCommandID + 1

                        CommandInd = CommandInd + 1
                    Next
                Next
            End With
        End If

        ' True whenever the environment is known, even if it has no commands.
        Return bCMDfound
    End Function

    Sub TerminateCommands()
        Dim i As Integer
        Dim bTerminateok As Boolean

        ' Only initialised tools are terminated. Exceptions are swallowed so that one failing tool
        ' does not stop the rest. If TerminateTool returns False, the tool stays marked as
        ' initialised.
        For i = 0 To m_AddinTools.Count - 1
            If m_AddinTools.Values(i).Initalised Then
                Try
                    logger.Debug("Terminate Tool: " & m_AddinTools.Values(i).ToolName)
                    bTerminateok = m_AddinTools.Values(i).Tool.TerminateTool
                    If bTerminateok Then m_AddinTools.Values(i).Initalised = False
                    logger.Debug("Terminated tool finished: " & m_AddinTools.Values(i).ToolName)
                Catch ex As Exception
                    'do nothing
                End Try
            End If
        Next
    End Sub

    Sub CallToolCommand(ByRef ToolCommandID As Integer, ByRef ActiveDoc As Object)
        Dim ToolIndex As Integer
        Dim ToolCommandIndex As Short

        ' Example: id 1203 gives ToolIndex 12 and ToolCommandIndex 3.
        CommandByKey(ToolCommandID, ToolIndex, ToolCommandIndex)

        ' einfach sicherheitshalber!
        If m_AddinTools.ContainsKey(ToolIndex) Then

            ' Only the log line is guarded, because the cast or .Name fails when ActiveDoc is not
            ' a SolidEdgeDocument. The command still starts.
            Try
                logger.Debug("Start Tool " & ToolIndex.ToString & " command " & ToolCommandIndex.ToString & " for " & DirectCast(ActiveDoc, SolidEdgeDocument).Name)
            Catch ex As Exception
                'do nothing
            End Try

            'start the command
            m_AddinTools.Item(ToolIndex).Tool.StartCommand(ToolCommandIndex, ActiveDoc)
        End If
    End Sub

    ''' <summary>
    ''' When the tool index is unknown, the function returns the Integer default of 0.
    ''' </summary>
    Function UpdateToolCommand(ByRef ToolCommandID As Integer) As Integer
        Dim ToolIndex As Integer
        Dim ToolCommandIndex As Short

        CommandByKey(ToolCommandID, ToolIndex, ToolCommandIndex)

        ' einfach sicherheitshalber!
        If m_AddinTools.ContainsKey(ToolIndex) Then

            'get Command Status
            UpdateToolCommand = m_AddinTools.Item(ToolIndex).Tool.GetUpdatedUICommand(ToolCommandIndex)
        End If
    End Function

    Friend Function GetReleaseNotesHelp(ByVal HelpPath As String) As String
        Dim i As Integer
        Dim strHelp As String
        Dim FoundHelp As String

        strHelp = ""
        FoundHelp = ""
        If Directory.Exists(HelpPath) Then
            'Standard Helpfile name
            For i = 0 To 20
                strHelp = HELP_FILE_NAME & i.ToString & ".chm"
                If File.Exists(Path.Combine(HelpPath, strHelp)) Then FoundHelp = strHelp
            Next
            If FoundHelp <> "" Then
                Return Path.Combine(HelpPath, FoundHelp)
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Culture priority: the registry value first, then the Solid Edge install language, then the
    ''' OS UI culture. Whichever fallback is chosen gets written back to the registry. LangFound
    ''' receives a diagnostic summary of all sources consulted.
    ''' </summary>
    Private Function GetLanguage(ByRef LangFound As String) As String
        Dim strLang As String
        Dim objConfig As ConfigFile
        Dim ConfigKey As String
        Dim CultureCurrentUser As String
        Dim PrefLanguage As String
        Dim StandardCulture As String
        Dim objInstallData As SEInstallData

        objInstallData = Nothing
        strLang = ""
        CultureCurrentUser = ""
        PrefLanguage = ""
        StandardCulture = ""
        LangFound = ""

        objConfig = New ConfigFile
        objConfig.InitConfigMode(ConfigFile.ConfigMode.ConfigModeRegistry, "CurrentUser")

        ConfigKey = REG_KEY_TOOLS_BASE

        Try
            ' A read error leaves CultureCurrentUser empty, so it counts the same as a missing
            ' value.
            CultureCurrentUser = objConfig.GetConfigString(ConfigKey, REG_STD_CULTURE, "")
        Catch ex As Exception
            'do nothing
        End Try

        strLang = System.Globalization.CultureInfo.CurrentUICulture.Name
        LangFound = "OS: " & strLang & ", HKEY_CURRENT_USER: " & CultureCurrentUser

        ' Solid Edge install data is only queried when the registry has no value, and the COM
        ' object is released right after use.
        If CultureCurrentUser = "" Then
            objInstallData = New SEInstallData
            PrefLanguage = System.Globalization.CultureInfo.GetCultureInfo(objInstallData.GetLanguageID()).Name
            LangFound = LangFound & ", SE: " & PrefLanguage
            If objInstallData IsNot Nothing AndAlso Marshal.IsComObject(objInstallData) Then
                Marshal.ReleaseComObject(objInstallData)
            End If
        End If

        'OS
        If CultureCurrentUser = "" And PrefLanguage = "" Then
            StandardCulture = strLang

            objConfig.SetConfigString(ConfigKey, REG_STD_CULTURE, strLang)

            CultureCurrentUser = strLang
        End If

        'SE
        If CultureCurrentUser = "" And PrefLanguage <> "" Then
            objConfig.SetConfigString(ConfigKey, REG_STD_CULTURE, PrefLanguage)
            StandardCulture = PrefLanguage
        Else
            StandardCulture = CultureCurrentUser
        End If

        objConfig = Nothing
        Return StandardCulture
    End Function

    Private Function GetTestMode() As Boolean
        Dim objConfig As ConfigFile
        Dim ConfigKey As String
        Dim AddinDebug As String

        AddinDebug = "0"
        GetTestMode = False

        objConfig = New ConfigFile
        objConfig.InitConfigMode(ConfigFile.ConfigMode.ConfigModeRegistry, "CurrentUser")

        ConfigKey = REG_KEY_TOOLS_BASE
        Try
            AddinDebug = objConfig.GetConfigString(ConfigKey, REG_TEST_MODE, "")
        Catch ex As Exception
            'do nothing
        End Try

        ' Only the exact string "1" turns test mode on; a missing value, a read error or any other
        ' text leaves it False.
        If AddinDebug = "1" Then GetTestMode = True

        objConfig = Nothing
    End Function

#Region "private Methodes"

    Private Sub CommandByKey(ByVal Key As Integer, ByRef ToolIndex As Integer, ByRef ToolCommandIndex As Short)
        ' Integer division and Mod undo the tool × 100 + command encoding, which limits each tool
        ' to command numbers 0 through 99.
        ToolIndex = Key \ 100
        ToolCommandIndex = CType(Key Mod 100, Short)
    End Sub

    Private Function GetIconPath(ByVal IconName As String) As String
        Dim FilePath As String
        Dim FullPath As String

        FilePath = My.Application.Info.DirectoryPath

        FullPath = FilePath & "\Images\" & IconName

        ' The default icon path is used without checking that it exists.
        If My.Computer.FileSystem.FileExists(FullPath) = False Then
            FullPath = FilePath & DEFAULT_ICON
        End If

        GetIconPath = FullPath
    End Function

#End Region

End Module
