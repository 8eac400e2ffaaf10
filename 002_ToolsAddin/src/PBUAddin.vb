Option Explicit On

Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Reflection
Imports SolidEdgeFramework
Imports System.IO
Imports log4net
Imports log4net.Config
Imports System.Xml

''' <summary>
''' This GUID forms the CLSID registry key that RegisterFunction writes and UnregisterFunction
''' deletes. Changing it leaves the old key behind.
''' </summary>
<ComVisible(True), Guid("535F00BD-BC62-472e-9ED2-0F8D397947EF"), ProgId("PBUTools.Addin")>
Public Class PBUAddin
    Implements ISolidEdgeAddIn

    Const MENU_NAME As String = "PBU Tools"
    Const LOG_FILE_NAME As String = "PBU_SE_TOOLS"
    Private ResourceHandle As Integer

    ''' <summary>
    ''' True while reconnected buttons still need their icons, styles and help. OnCommandUpdateUI
    ''' clears it.
    ''' </summary>
    Private _DoInitButtons As Boolean
    Private m_addin As AddIn
    Private m_application As Application
    ''' <summary>
    ''' OnCommand and OnCommandUpdateUI are bound through Handles, so they receive nothing until
    ''' this field is assigned in OnConnection.
    ''' </summary>
    Private WithEvents m_AddinEvents As ISEAddInEvents_Event
    Private logger As ILog = Nothing

    Sub New()

    End Sub

#Region "ISolidEdgeAddInEx Interface"
    Public Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As SeConnectMode, ByVal AddInInstance As AddIn) Implements ISolidEdgeAddIn.OnConnection

        '--------------------------------------------------------------------------------
        'Purpose: Startup code, add your own startup code to this method as needed.
        'Entered: Application = the Solid Edge application object.
        '         ConnectMode = tells what mode that Solid Edge is starting in.
        '         AddInInstance = the AddIn instance object for this add in.
        'Returns: Nothing.
        '--------------------------------------------------------------------------------

        m_addin = AddInInstance
        ' Throws InvalidCastException if the passed object does not implement
        ' SolidEdgeFramework.Application.
        m_application = DirectCast(Application, SolidEdgeFramework.Application)
        Dim myMajorVersion As Integer
        Dim sver As String = m_application.Version
        Dim strs() As String = sver.Split(New Char() {"."c})
        Try
            ' A first part that is not an integer leaves myMajorVersion at 0 and the exception is
            ' dropped; for example "12.3" gives 12.
            myMajorVersion = CType(strs(0), Integer)
        Catch ex As Exception
        End Try
        strs = Nothing

        'Initialse logging
        InitLogging(Me.GetType.Namespace)

        ' logger stays Nothing until InitLogging above has run, so no logging may move ahead of
        ' that call.
        logger.Info("-------------------------------------------------------")
        logger.Info("--- OnConnection: PBU SE TOOLS Addin for Solid Edge")
        logger.Info("-------------------------------------------------------")

        'Initialise Addin
        InitCommands(myMajorVersion, m_application)

        'Add your AddIn Events here.
        m_AddinEvents = DirectCast(m_addin.AddInEvents, ISEAddInEvents_Event)

        'Add and set any other AddIn info.
        'The GUI version should be a unique code, we use the tools hash code value
        AddInInstance.GuiVersion = m_AddinTools.GetToolsHashCode
        logger.Debug("The addin GUI Version is " & CStr(AddInInstance.GuiVersion))

        AddInInstance.Description = vbLf & My.Application.Info.Title

        logger.Debug("The addin assigned GUID is " & AddInInstance.GUID)

        AddInInstance.Visible = True

    End Sub

    Public Sub OnDisconnection(ByVal DisconnectMode As SeDisconnectMode) Implements ISolidEdgeAddIn.OnDisconnection

        '--------------------------------------------------------------------------------
        'Purpose: Shutdown code, add your own shutdown code to this method as needed.
        'Entered: DisconnectMode = tells what mode that Solid Edge is shutting down in.
        'Returns: Nothing.
        '--------------------------------------------------------------------------------


        logger.Info("-------------------------------------------------------")
        logger.Info("--- OnDisconnection")
        logger.Info("-------------------------------------------------------")
        logger.Info("terminate command")

        ' Commands are terminated while m_addin and m_application are still set; both are released
        ' and cleared just below.
        TerminateCommands()

        If m_addin IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(m_addin) Then
            ' ReleaseComObject drops the runtime wrapper's reference, and clearing the field keeps
            ' later calls from using a released wrapper.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_addin)
            m_addin = Nothing
        End If
        If m_application IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(m_application) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_application)
            m_application = Nothing
        End If
        logger.Info("After terminate")

    End Sub


    Public Sub OnConnectToEnvironment(ByVal EnvCatID As String, ByVal pEnvironmentDispatch As Object,
           ByVal bFirstTime As Boolean) Implements ISolidEdgeAddIn.OnConnectToEnvironment
        logger.Debug("OnConnectToEnvironment for " & EnvCatID)
        If _
            GenerateEnvironmentCommands(EnvCatID) _
                Then
            logger.Info("SetAddinInfo for " & EnvCatID)
            Dim strHM As String
            Dim strHF As String
            Dim exec As Assembly = Assembly.GetExecutingAssembly()
            strHM = exec.Location
            strHF = My.Application.Info.DirectoryPath
            ' The handle of this assembly's own file is passed to SetAddInInfo as the resource
            ' handle. It is loaded again and overwritten on every environment connection.
            ResourceHandle = Win32.api_LoadLibrary(strHM)
            ' Keys in m_Environments are lowercase and Item does not lower-case them, hence
            ' ToLower here.
            With m_Environments.Item(EnvCatID.ToLower)
                ' Give names to buttons to be created

                Try
                    ' A failure here is ignored and the button creation below still runs.
                    Call m_addin.SetAddInInfo(ResourceHandle, EnvCatID, MENU_NAME, -1, -1, -1, -1, .CommandCount,
                    m_CommandText, .SECommandIds)
                Catch ex As Exception
                End Try


                ' Add buttons to ribbon bar.
                If bFirstTime Then

                    For IndexCount = 0 To (.CommandCount - 1)
                        ' Each button has its own Try, so one failing command does not stop the
                        ' rest; a failed one is skipped without logging.
                        Try
                            .Buttons(IndexCount) = _
                                m_addin.AddCommandBarButton(EnvCatID, .GroupNames(IndexCount), .CommandIds(IndexCount))
                            .Buttons(IndexCount).LoadFace(.CommandIcons(IndexCount))
                            .Buttons(IndexCount).Style = CType(.CommandStyles(IndexCount), SeButtonStyle)
                            If m_CommandHelpFile(IndexCount) = "" Then
                                .Buttons(IndexCount).HelpFile = m_ReleasenotesHelpFile
                                ' With no per-command help file, the topic is the command ID
                                ' rounded down to its hundred, e.g. 1203 \ 100 * 100 = 1200.
                                .Buttons(IndexCount).HelpContextId = (.CommandIds(IndexCount) \ 100) * 100
                            Else
                                .Buttons(IndexCount).HelpFile = m_CommandHelpFile(IndexCount)
                                .Buttons(IndexCount).HelpContextId = m_CommandHelpIndex(IndexCount)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Else
                    ' These buttons were already created on an earlier connection, so they are
                    ' restyled later in OnCommandUpdateUI instead of being added again.
                    _DoInitButtons = True
                End If

            End With
        End If

    End Sub




    Public Sub OnCommand(ByVal CommandID As Integer) Handles m_AddinEvents.OnCommand

        '--------------------------------------------------------------------------------
        'Purpose: This method handles execution of commands by Solid Edge when the commands 
        '         are selected on the Solid Edge UI. 
        'Entered: CommandID = command index who's execute we want to handle.
        'Returns: Nothing.
        '--------------------------------------------------------------------------------
        logger.Debug("OnCommand:  " & CommandID)
        CallToolCommand(CommandID, m_application.ActiveDocument)

    End Sub

    Public Sub OnCommandUpdateUI(ByVal CommandID As Integer, ByRef nCmdFlags As Integer, ByRef MenuItemText As String, ByRef nIDBitmap As Integer) Handles m_AddinEvents.OnCommandUpdateUI
        ' This is set when an environment is reconnected after its first time. It is cleared here
        ' only once at least one button is found, so until then the search repeats on every UI
        ' update.
        If _DoInitButtons Then
            Dim SeEnv As SolidEdgeFramework.Environment
            Dim cmdbtn As SolidEdgeFramework.CommandBarButton = Nothing
            Dim cmdbars As SolidEdgeFramework.CommandBars = Nothing
            SeEnv = m_application.Environments.Item(m_application.ActiveEnvironment)
            cmdbars = SeEnv.CommandBars
            Dim cmdIndex As Integer
            ' The active environment must be in m_Environments under its lowercase CATID.
            ' Otherwise Item throws, and nothing in this handler catches it.
            With m_Environments.Item(SeEnv.CATID.ToLower)

                For cmdIndex = 0 To (.CommandIds.Count - 1)
                    ' Buttons are found by the ID Solid Edge assigned (SECommandIds), not by the
                    ' add-in's own CommandIds. The button of the previous index is released first.
                    ReleaseCOM(cmdbtn)
                    cmdbtn = DirectCast(cmdbars.FindControl(SeControlType.SeControlTypeCommandBarButton, .SECommandIds(cmdIndex), Nothing, Nothing), CommandBarButton)
                    If cmdbtn IsNot Nothing Then
                        _DoInitButtons = False

                        cmdbtn.LoadFace(.CommandIcons(cmdIndex))
                        cmdbtn.Style = CType(.CommandStyles(cmdIndex), SeButtonStyle)
                        If m_CommandHelpFile(cmdIndex) = "" Then
                            cmdbtn.HelpFile = m_ReleasenotesHelpFile
                            cmdbtn.HelpContextId = (.CommandIds(cmdIndex) \ 100) * 100
                        Else
                            cmdbtn.HelpFile = m_CommandHelpFile(cmdIndex)
                            cmdbtn.HelpContextId = m_CommandHelpIndex(cmdIndex)

                        End If
                    End If


                Next

            End With
            ReleaseCOM(cmdbars)
            ReleaseCOM(cmdbtn)
            ReleaseCOM(SeEnv)
        End If
        ' The flags come from the tools on every call, whether or not buttons were restyled above.
        nCmdFlags = UpdateToolCommand(CommandID)
    End Sub

#End Region

#Region "Private Helper Methods"

    ''' <summary>
    ''' A config file beside the assembly wins. The embedded config is used when that file is
    ''' missing or leaves the repository unconfigured.
    ''' </summary>
    Private Sub InitLogging(ByVal configEmbeddedNamespace As String)

        Dim exec As Assembly = Assembly.GetExecutingAssembly()
        Dim assemblyLocation As String
        Dim logConfigLocation As String

        assemblyLocation = Path.GetDirectoryName(exec.Location)


        logConfigLocation = Path.Combine(assemblyLocation, "SEToolsAddinLogConfig.xml")

        If File.Exists(logConfigLocation) Then
            XmlConfigurator.Configure(New FileInfo(logConfigLocation))

            'If the logging config is not setup properly the repository will not be configured.
            If LogManager.GetRepository().Configured = False Then
                LoadEmbeddedConfig(configEmbeddedNamespace, "log4netConfig.xml", exec)
            End If

        Else
            LoadEmbeddedConfig(configEmbeddedNamespace, "log4netConfig.xml", exec)
        End If

        ' The logger is named after PBUAddin, the declaring type of this method.
        logger = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    End Sub

    Private Sub LoadEmbeddedConfig(ByVal assemblyNamespace As String, ByVal configFileName As String, ByVal asm As Assembly)

        ' The resource name is "<namespace>.log4netConfig.xml". GetManifestResourceStream returns
        ' Nothing if no resource has that exact name.
        Dim embeddedStrm = asm.GetManifestResourceStream(assemblyNamespace + "." + configFileName)

        XmlConfigurator.Configure(embeddedStrm)
        embeddedStrm.Close()

    End Sub


    ''' <summary>
    ''' Skips Nothing, so callers may pass a lookup that found no object, and objects that are no
    ''' COM objects, for which ReleaseComObject would throw ArgumentException.
    ''' </summary>
    Private Sub ReleaseCOM(ByVal ThisObject As Object)
        If ThisObject IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(ThisObject) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(ThisObject)
        End If
    End Sub

#End Region

#Region " Register/Unregister Functions"

    ''' <summary>
    ''' Runs during COM registration of the assembly and writes the add-in keys under
    ''' HKEY_CLASSES_ROOT\CLSID\{guid}.
    ''' </summary>
    <ComRegisterFunction()>
    Public Shared Sub RegisterFunction(ByVal t As Type)


        'Register in command info into the registry. 
        'Register as a Solid Edge AddIn.

        Dim key As RegistryKey = Nothing

        Dim desc As AssemblyDescriptionAttribute
        Dim descKey As RegistryKey = Nothing

        Dim Environ As cEnvironmentInfos = Nothing
        ' This runs before the Try, so a failure here stops registration and is not swallowed.
        GetMyEnvironments(Environ)
        Try


            ' CreateSubKey opens the key if it already exists, so registering again overwrites
            ' values in place.
            key = Registry.ClassesRoot.CreateSubKey("CLSID\{" & t.GUID.ToString() & "}")

            key.SetValue("AutoConnect", 1)

            Dim att As AssemblyTitleAttribute

            If t.Assembly.IsDefined(GetType(AssemblyTitleAttribute), True) Then

                att = CType(Attribute.GetCustomAttribute(t.Assembly,
                                                        GetType(AssemblyTitleAttribute)), AssemblyTitleAttribute)

                key.SetValue("409", att.Title)
                'w/out this, any registered name is used instead of AssemblyTitle
                key.SetValue("407", att.Title)

            End If
            If t.Assembly.IsDefined(GetType(AssemblyDescriptionAttribute), True) Then
                desc = CType(Attribute.GetCustomAttribute(t.Assembly,
                                                           GetType(AssemblyDescriptionAttribute)),
                             AssemblyDescriptionAttribute)
                descKey = key.CreateSubKey("Summary")
                descKey.SetValue("", "description of this Solid Edge AddIn")
                descKey.SetValue("409", desc.Description)
                descKey.SetValue("407", desc.Description)
                descKey.Close()
            End If

            key.CreateSubKey("Implemented Categories\{26B1D2D1-2B03-11d2-B589-080036E8B802}").Close()
            For indexNum As Integer = 0 To (Environ.Count - 1)
                Console.WriteLine("Register for environment " & Environ.Values(indexNum).ID & "(" & Environ.Values(indexNum).Name & ")")
                ' AddEnvironment stores IDs in lowercase, so these subkeys use lowercase CATIDs.
                key.CreateSubKey("Environment Categories\" & Environ.Values(indexNum).ID).Close()
            Next

            Console.WriteLine("Assembly location " & Path.GetDirectoryName(t.Assembly.Location))
            Dim strHelp As String = ""
            strHelp = GetReleaseNotesHelp(Path.Combine(Path.GetDirectoryName(t.Assembly.Location), "Docs"))
            Console.WriteLine(strHelp)
            ' The Help key is written only when a release-notes help file was found in the Docs
            ' folder.
            If strHelp <> "" Then
                Dim helpkey As RegistryKey = Nothing
                helpkey = key.CreateSubKey("Help")

                helpkey.SetValue("409", strHelp)
                helpkey.SetValue("407", strHelp)
                helpkey.Close()
            End If
        Catch ex As Exception
            ' The caller (regasm) reports the failure; the keys are closed below.
            Throw
        Finally
            ' descKey may already be closed in the Try; closing it again has no effect.
            If (descKey IsNot Nothing) Then
                descKey.Close()
            End If

            If (key IsNot Nothing) Then
                key.Close()
            End If
        End Try

    End Sub

    <ComUnregisterFunction()>
    Public Shared Sub UnregisterFunction(ByVal t As Type)

        'Unregister info from the registry. 
        'Unregister as a Solid Edge AddIn.

        Try
            ' Removes the whole CLSID key with all its subkeys. A missing key throws and the error
            ' is ignored, so unregistering twice does not fail.
            Registry.ClassesRoot.DeleteSubKeyTree("CLSID\{" & t.GUID.ToString() & "}")

        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
