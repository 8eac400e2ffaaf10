Imports System.IO
Imports Microsoft.Win32
Imports SolidEdgeFramework

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The add-in's jobs, run as Solid Edge runs them on the stand-in; the fit table tool in Tools\
''' is the tool. No licence exists: where a test needs a licensed tool it marks it so itself.
''' </summary>
Public Class AddinTests
    Private Const DraftCatID As String = "{08244193-B78D-11d2-9216-00C04F79BE98}"
    ''' <summary>
    ''' User key that holds DefaultCulture and the AddinTest switch; the constructor and the connect
    ''' test write it before the add-in reads it.
    ''' </summary>
    Private Const ToolsKey As String = "Software\PBU\SE Tools"
    ''' <summary>
    ''' Machine key where SetEnabled stores a tool's disabled flag; the constructor deletes it so
    ''' each test starts with the tool enabled.
    ''' </summary>
    Private Const EnabledKey As String = "Software\VALRETIA\SE Tools\Version 106\Tools\ClsTab"

    ''' <summary>
    ''' xUnit builds a new AddinTests for every test, so every test gets a fresh Application, AddIn
    ''' and add-in object. The module-level m_AddinTools, m_Environments and m_NLS are shared, which
    ''' is why the assembly turns off parallel runs.
    ''' </summary>
    Private ReadOnly App As New Application
    Private ReadOnly Instance As AddIn
    Private ReadOnly Addin As New PBUAddin

    Public Sub New()
        ' Loads the drawing into App first, so a draft document is active before any command runs
        ' on it.
        DrawingFile.Open(App, Path.Combine(My.Application.Info.DirectoryPath, "Drawing1.xml"))
        ' The add-in record Solid Edge would pass to OnConnection, with the same class id that
        ' RegisterFunction writes under CLSID.
        Instance = New AddIn(App, "{535F00BD-BC62-472E-9ED2-0F8D397947EF}")
        ' Fixes the culture so language-dependent names such as "Fit table" come out the same in
        ' every test.
        Registry.CurrentUser.CreateSubKey(ToolsKey).SetValue("DefaultCulture", "en-US")
        ' False lets the delete pass silently when the key is already absent.
        Registry.LocalMachine.DeleteSubKeyTree(EnabledKey, False)
    End Sub

    ''' <summary>What the add-in does when its licence check passes for the tool (key 4).</summary>
    Private Sub MarkToolLicensed()
        ' Key 4 is the index the fit table tool reports, and the key ReadTools files it under.
        With m_AddinTools.Item(4)
            .Licensed = SEAddinToolInfo.LicenseStatus.LicenseOK
            ' Only an initialised tool lends commands to environments, and initialising needs the
            ' language and the application.
            .Initalised = .Tool.InitializeTool("en-US", App)
        End With
        ' SetupEnvironments is run again because the tool became usable only after OnConnection
        ' had set up the environments, and its commands must now be collected.
        m_Environments.SetupEnvironments()
    End Sub

    Private ReadOnly Property Buttons As List(Of CommandBarButton)
        Get
            ' Draft environment command bar buttons, read afresh on each use so the tests see
            ' buttons added or restyled later.
            Return App.Environments(DrawingFile.DraftEnvironment).CommandBars.Buttons
        End Get
    End Property

    <Fact>
    Public Sub RegisterWritesAddinKeysAndUnregisterRemovesThem()
        Dim Docs As String = Path.Combine(Path.GetDirectoryName(GetType(PBUAddin).Assembly.Location), "Docs")
        Directory.CreateDirectory(Docs)
        ' Without a release notes file in Docs, RegisterFunction writes no Help key, and the
        ' assert on the Help value would fail.
        File.WriteAllText(Path.Combine(Docs, "ReleaseInfo106.2.chm"), "")
        Try
            PBUAddin.RegisterFunction(GetType(PBUAddin))
            Dim Key As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\{535f00bd-bc62-472e-9ed2-0f8d397947ef}")
            Assert.Equal(1, CInt(Key.GetValue("AutoConnect")))
            Assert.Equal("PBU SE Tools", Key.GetValue("409"))
            Assert.Equal("PBU Tools Addin for Solid Edge", Key.OpenSubKey("Summary").GetValue("407"))
            Assert.NotNull(Key.OpenSubKey("Implemented Categories\{26B1D2D1-2B03-11d2-B589-080036E8B802}"))
            ' Fourteen environment categories are registered, the draft one among them.
            Assert.Equal(14, Key.OpenSubKey("Environment Categories").SubKeyCount)
            Assert.NotNull(Key.OpenSubKey("Environment Categories\" & DraftCatID.ToLower))
            Assert.Equal(Path.Combine(Docs, "ReleaseInfo106.2.chm"), Key.OpenSubKey("Help").GetValue("409"))
        Finally
            Directory.Delete(Docs, True)
        End Try
        PBUAddin.UnregisterFunction(GetType(PBUAddin))
        ' A second unregister on keys that are already gone must not throw.
        PBUAddin.UnregisterFunction(GetType(PBUAddin))
        Assert.Null(Registry.ClassesRoot.OpenSubKey("CLSID\{535f00bd-bc62-472e-9ed2-0f8d397947ef}"))
        PBUAddin.RegisterFunction(GetType(PBUAddin))
        Assert.Null(Registry.ClassesRoot.OpenSubKey("CLSID\{535f00bd-bc62-472e-9ed2-0f8d397947ef}\Help"))

        ' A registry failure (here a file where Mono keeps the CLSID key) reaches the caller.
        PBUAddin.UnregisterFunction(GetType(PBUAddin))
        ' Default path used when MONO_REGISTRY_PATH is unset.
        Dim KeyDir As String = Path.Combine(If(System.Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), "/etc/mono/registry"),
                                            "ClassesRoot", "clsid", "{535f00bd-bc62-472e-9ed2-0f8d397947ef}")
        ' A plain file in place of the key folder makes the next key creation fail.
        File.WriteAllText(KeyDir, "")
        Try
            Assert.ThrowsAny(Of Exception)(Sub() PBUAddin.RegisterFunction(GetType(PBUAddin)))
        Finally
            File.Delete(KeyDir)
        End Try
    End Sub

    <Fact>
    Public Sub ConnectFindsTheToolAndDisconnectTerminatesIt()
        Dim LogFile As String = Path.GetTempFileName
        Dim Config As String = Path.Combine(Path.GetDirectoryName(GetType(PBUAddin).Assembly.Location), "SEToolsAddinLogConfig.xml")
        ' Logs INFO and above to a temporary file; the add-in reads this config from beside its
        ' own assembly.
        File.WriteAllText(Config, "<log4net><appender name=""f"" type=""log4net.Appender.FileAppender""><file value=""" & LogFile &
            """/><layout type=""log4net.Layout.PatternLayout""><conversionPattern value=""%level %message%newline""/></layout></appender>" &
            "<root><level value=""INFO""/><appender-ref ref=""f""/></root></log4net>")
        ' AddinTest "1" is set before connecting and reset in Finally, so a failed connect leaves
        ' neither this value nor the log config behind.
        Registry.CurrentUser.CreateSubKey(ToolsKey).SetValue("AddinTest", "1")
        Try
            Addin.OnConnection(App, SeConnectMode.seConnectAtStartup, Instance)
        Finally
            File.Delete(Config)
            Registry.CurrentUser.CreateSubKey(ToolsKey).SetValue("AddinTest", "0")
        End Try
        Assert.Equal("en-US", m_NLS.Language)
        Assert.Equal(106, m_AddinTools.SEVersion)
        Assert.Equal(1, m_AddinTools.Count)
        Assert.Equal("ClsTab", m_AddinTools.Item(4).ToolShortName)
        Assert.Equal("Fit table", m_AddinTools.Item(4).ToolName)
        ' The GUI version Solid Edge compares is the hash of the tool set.
        Assert.Equal(m_AddinTools.GetToolsHashCode, Instance.GuiVersion)
        Assert.True(Instance.Visible)
        Dim Log As String = File.ReadAllText(LogFile)
        Assert.Contains("--- OnConnection", Log)
        ' A DEBUG line turns up even though the config's root level is INFO, so connecting with
        ' AddinTest set changes the logged level.
        Assert.Contains("DEBUG Look for Tools in:", Log)
        Assert.Contains("1 Tools found.", Log)

        MarkToolLicensed()
        Assert.True(m_AddinTools.Item(4).Initalised)
        ' Disconnect must terminate each initialised tool; after it the tool is uninitialised and
        ' reports no commands.
        Addin.OnDisconnection(SeDisconnectMode.seDisconnectAtShutdown)
        Assert.False(m_AddinTools.Item(4).Initalised)
        Assert.Equal(0, m_AddinTools.Item(4).Tool.GetCommandCount)
    End Sub

    <Fact>
    Public Sub EnvironmentGetsCommandsButtonsAndRestyledButtonsLater()
        Addin.OnConnection(App, SeConnectMode.seConnectAtStartup, Instance)
        MarkToolLicensed()
        ' True marks the first connect to this environment, which creates the command bar buttons.
        Addin.OnConnectToEnvironment(DraftCatID, Nothing, True)
        Dim Info As AddInInfo = Instance.Infos(DraftCatID)
        Assert.Equal("PBU Tools", Info.CategoryName)
        ' Combined ids are tool key times 100 plus command index: tool 4, commands 0 and 1, give
        ' 400 and 401.
        Assert.Equal({400, 401}, Info.CommandIDs)
        ' A command name is "PBU_TOOLS" plus the short name and a two-digit index, then the
        ' caption, joined by line feeds.
        Assert.StartsWith("PBU_TOOLSClsTab00" & vbLf & "Fit table" & vbLf, Info.CommandNames(0))
        Assert.Equal(2, Buttons.Count)
        Assert.EndsWith("Wolke.png", Buttons(1).Face)
        Assert.Equal(400, Buttons(1).HelpContextId)

        Buttons(0).Style = SeButtonStyle.seButtonCaptionOnly
        ' A later connect (False) must neither add duplicate buttons nor overwrite a style the
        ' user picked.
        Addin.OnConnectToEnvironment(DraftCatID, Nothing, False)
        Assert.Equal(2, Buttons.Count)
        Assert.Equal(SeButtonStyle.seButtonCaptionOnly, Buttons(0).Style)
        ' The UI update for command 400 is what sets the style back to the tool's own.
        CType(Instance.AddInEvents, AddInEvents).RaiseCommandUpdateUI(400)
        Assert.Equal(SeButtonStyle.seButtonAutomatic, Buttons(0).Style)
        Addin.OnDisconnection(SeDisconnectMode.seDisconnectAtShutdown)
    End Sub

    <Fact>
    Public Sub CommandIdGoesToTheRightToolCommand()
        Addin.OnConnection(App, SeConnectMode.seConnectAtStartup, Instance)
        MarkToolLicensed()
        Addin.OnConnectToEnvironment(DraftCatID, Nothing, True)
        Dim Events = CType(Instance.AddInEvents, AddInEvents)
        ' 400 is split into tool 4, command 0; the result 1 comes from the tool.
        Assert.Equal(1, Events.RaiseCommandUpdateUI(400))
        Assert.Equal(0, Events.RaiseCommandUpdateUI(9900))
        Events.RaiseCommand(9900)
        Dim Sheet = CType(App.ActiveDocument, SolidEdgeDraft.DraftDocument).ActiveSheet
        Assert.Equal(0, Sheet.TextBoxes.Count)
        Events.RaiseCommand(400)
        Assert.Contains(Sheet.TextBoxes.All, Function(t) t.Layer = "Passmaß" AndAlso t.Text = "Ø25 H7")
        ' With no active document, the update for 401 returns 0.
        App.ActiveDocument = Nothing
        Assert.Equal(0, Events.RaiseCommandUpdateUI(401))
        Addin.OnDisconnection(SeDisconnectMode.seDisconnectAtShutdown)
    End Sub

    <Fact>
    Public Sub ToolWithoutLicenceOffersNoCommand()
        Dim Licenses As String = Path.Combine(My.Application.Info.DirectoryPath, "Licenses")
        Directory.CreateDirectory(Licenses)
        ' A licence folder that holds only an unreadable file.
        File.WriteAllText(Path.Combine(Licenses, "junk.lic"), "not a licence")
        Try
            Addin.OnConnection(App, SeConnectMode.seConnectAtStartup, Instance)
        Finally
            Directory.Delete(Licenses, True)
        End Try
        With m_AddinTools.Item(4)
            Assert.True(.NeedsLicense)
            Assert.Equal(SEAddinToolInfo.LicenseStatus.LicenseNotFound, .Licensed)
            Assert.False(.Initalised)
        End With
        Addin.OnConnectToEnvironment(DraftCatID, Nothing, True)
        ' An unlicensed tool stays uninitialised, so the environment gets no command ids and no
        ' buttons.
        Assert.Empty(Instance.Infos(DraftCatID).CommandIDs)
        Assert.Empty(Buttons)
        Dim Lic As New VALRETIATools_Licenses
        Lic.ReadAllLicenses(106)
        Assert.Equal(0, Lic.LicenseCount)
        Assert.Equal(SEAddinToolInfo.LicenseStatus.LicenseNotFound, Lic.TestLicense1(4, 106, "{E09F1CA6-8902-413e-A2F4-EEC3C46D4392}", Now))
    End Sub

    <Fact>
    Public Sub DisabledToolOffersNoCommand()
        Dim Tools As New SEAddinTools
        ' Enabled by default because the constructor deleted the enabled key.
        Assert.True(Tools.GetEnabled("ClsTab", 0, 106))
        Assert.True(Tools.SetEnabled(False, "ClsTab", 0, 106))
        ' The disabled flag is read back even when GetEnabled is given other version numbers.
        Assert.False(Tools.GetEnabled("ClsTab", 106, 999))
        Addin.OnConnection(App, SeConnectMode.seConnectAtStartup, Instance)
        Dim Hash As Integer = m_AddinTools.GetToolsHashCode
        MarkToolLicensed()
        Assert.False(m_AddinTools.Item(4).Enabled)
        Addin.OnConnectToEnvironment(DraftCatID, Nothing, True)
        Assert.Empty(Buttons)
        ' Enabling again and refreshing is needed for the add-in to see the change, since it read
        ' the flag at connect.
        Tools.SetEnabled(True, "ClsTab", 106, 0)
        m_AddinTools.RefreshEnabled()
        Assert.True(m_AddinTools.Item(4).Enabled)
        ' The enabled state is part of the tools hash, so toggling it gives a new GUI version.
        Assert.NotEqual(Hash, m_AddinTools.GetToolsHashCode)
        Addin.OnDisconnection(SeDisconnectMode.seDisconnectAtShutdown)
    End Sub
End Class
