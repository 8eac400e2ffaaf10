Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports VALRETIATool.VALRETIAToolInterfaces

''' <summary>
''' A tool the add-in finds by its class names; what it reports is set through AppDomain data, so
''' copies of this assembly in a Tools folder report the same. It records the command it got.
''' </summary>
Public Class VALRETIAToolInfo
    Implements IPBUToolInfo
    ''' <summary>
    ''' AppDomain data is shared by every copy of this assembly loaded in the domain, so SetFake
    ''' steers the tool info of each copy. A key that was never set reads as Nothing, and CInt turns
    ''' that into 0.
    ''' </summary>
    Private Shared Function Data(ByVal Name As String) As Object
        Return AppDomain.CurrentDomain.GetData("Fake" & Name)
    End Function
    Public Function GetLanguage() As String Implements IPBUToolInfo.GetLanguage
        Return "de-DE"
    End Function
    Public Sub SetLanguage(ByVal Language As String) Implements IPBUToolInfo.SetLanguage
    End Sub
    Public Function GetToolShortName() As String Implements IPBUToolInfo.GetToolShortName
        Return CStr(Data("Name"))
    End Function
    Public Function GetToolName() As String Implements IPBUToolInfo.GetToolName
        Return "Fake"
    End Function
    Public Function GetToolDescription() As String Implements IPBUToolInfo.GetToolDescription
        Return "Fake"
    End Function
    Public Function GetToolIndex() As Integer Implements IPBUToolInfo.GetToolIndex
        ' Index 0 makes ReadTools give the tool a free key from 100 up.
        Return CInt(Data("Index"))
    End Function
    Public Function GetToolKey() As String Implements IPBUToolInfo.GetToolKey
        Return "{fake}"
    End Function
    Public Function GetToolSEVersion() As Integer Implements IPBUToolInfo.GetToolSEVersion
        Return CInt(Data("Version"))
    End Function
End Class

Public Class VALRETIATool
    Implements IPBUTool
    ''' <summary>
    ''' Each entry is one command's group text, so the array length is also the command count.
    ''' </summary>
    Public Groups As String() = {}
    ''' <summary>
    ''' -1 until StartCommand runs, so a test can tell that no command was started.
    ''' </summary>
    Public LastCommand As Integer = -1
    Public Function InitializeTool(ByVal Language As String, ByRef SEAppl As Object) As Boolean Implements IPBUTool.InitializeTool
        Return True
    End Function
    Public Function TerminateTool() As Boolean Implements IPBUTool.TerminateTool
        Return True
    End Function
    Public Function GetCommandCount() As Integer Implements IPBUTool.GetCommandCount
        Return Groups.Length
    End Function
    Public Function GetCommandText(ByVal i As Short) As String Implements IPBUTool.GetCommandText
        Return "C" & i
    End Function
    Public Function GetCommandDescription(ByVal i As Short) As String Implements IPBUTool.GetCommandDescription
        Return "D" & i
    End Function
    Public Function GetCommandGroup(ByVal i As Short) As String Implements IPBUTool.GetCommandGroup
        ' An index outside Groups throws.
        Return Groups(i)
    End Function
    Public Function GetCommandIconFile(ByVal i As Short) As String Implements IPBUTool.GetCommandIconFile
        Return ""
    End Function
    Public Function GetCommandStyle(ByVal i As Short) As Integer Implements IPBUTool.GetCommandStyle
        Return 0
    End Function
    Public Sub StartCommand(ByVal CmdIndex As Short, ByRef SEDocument As Object) Implements IPBUTool.StartCommand
        LastCommand = CmdIndex
    End Sub
    Public Function GetUpdatedUICommand(ByVal i As Short) As Integer Implements IPBUTool.GetUpdatedUICommand
        ' 40 plus the index, so a test can see which command index came through: 1203 gives 43.
        Return 40 + i
    End Function
    Public Function GetEnvironmentCommands(ByVal EnvCatid As String) As Collection(Of Integer) Implements IPBUTool.GetEnvironmentCommands
        ' Offers commands 0 to n-1 in every environment, whatever the class id.
        Return New Collection(Of Integer)(Enumerable.Range(0, Groups.Length).ToList)
    End Function
End Class

Public Class RulesTests
    Private Const DraftCatID As String = "{08244193-b78d-11d2-9216-00c04f79be98}"

    <Fact>
    Public Sub GroupTextGivesGroupAndDefaults()
        ' "Drawing:2:3" and "Drawing" both land in group 2, and ":5" gives group 5 with the
        ' default name "Unknown". "x:a", whose part after the colon is not a number, is left out,
        ' so 3 commands are counted.
        Dim Tool As New VALRETIATool With {.Groups = {"Drawing:2:3", "Drawing", ":5", "x:a"}}
        m_AddinTools = New SEAddinTools
        m_AddinTools.AddNew(7)
        m_AddinTools.Item(7).Tool = Tool
        m_AddinTools.Item(7).Initalised = True
        ' GetMyEnvironments fills the environment list that SetupEnvironments then fills with the
        ' commands of initialised tools.
        GetMyEnvironments(m_Environments)
        m_Environments.SetupEnvironments()
        With m_Environments.Item(DraftCatID)
            Assert.Equal({2, 5}, .Groups.Keys)
            Assert.Equal({0, 1}, .Groups(2).CmdList.Keys)
            ' Tool 7, command 1: 7 * 100 + 1 = 701.
            Assert.Equal(701, .Groups(2).CmdList(1).CombinedID)
            Assert.Equal("Unknown", .Groups(5).GroupName)
            Assert.Equal(3, .CommandCount)
        End With
    End Sub

    <Fact>
    Public Sub GroupAndCommandKeysAreReusedOrNextFree()
        Dim Env As New cEnvironmentInfos
        Env.AddEnvironment("Draft", DraftCatID.ToUpper)
        With Env.Item(DraftCatID)
            Assert.Equal(2, .AddGroupByKey(2, "A"))
            ' Key 2 is taken by "A", so "B" gets the next free key, 3, and "C" the one after, 4.
            Assert.Equal(3, .AddGroupByKey(2, "B"))
            Assert.Equal(4, .AddGroupByKey(2, "C"))
            ' A group name already present keeps its key, whatever key is asked for.
            Assert.Equal(3, .AddGroupByKey(9, "B"))
            Dim Group As cGroupInfo = .Groups(2)
            Assert.Equal(0, Group.AddCommandByKey(5, 1, 2))
            Assert.Equal(1, Group.AddCommandByKey(5, 1, 3))
            ' The same last two arguments reuse command slot 0, whatever the first argument.
            Assert.Equal(0, Group.AddCommandByKey(9, 1, 2))
        End With
        Assert.Equal(307, New cCommandInfo With {.ToolID = 3, .CommandID = 7}.CombinedID)
        ' With a negative tool id the combined id is the command id negated: 3, 7 gives 307, but
        ' -1, 7 gives -7.
        Assert.Equal(-7, New cCommandInfo With {.ToolID = -1, .CommandID = 7}.CombinedID)
    End Sub

    <Fact>
    Public Sub CommandIdSplitsIntoToolAndCommand()
        Dim Tool As New VALRETIATool
        m_AddinTools = New SEAddinTools
        m_AddinTools.AddNew(12)
        m_AddinTools.Item(12).Tool = Tool
        ' 1203 splits into tool 12, command 3; tool 13 in 1303 is not loaded, so its update gives
        ' 0.
        Assert.Equal(43, UpdateToolCommand(1203))
        Assert.Equal(0, UpdateToolCommand(1303))
        CallToolCommand(1299, Nothing)
        Assert.Equal(99, Tool.LastCommand)
    End Sub

    Private Function ReadTools(ByVal SEVersion As Integer, ParamArray Files() As String) As (Tools As SEAddinTools, Errors As String)
        ' A fresh temp folder, so runs never see each other's tool copies.
        Dim Dir As String = Path.Combine(Path.GetTempPath(), "addin" & Guid.NewGuid.ToString("N"))
        For i As Integer = 0 To Files.Length - 1
            ' Each file gets its own numbered subfolder under Tools, so two copies of one dll do
            ' not overwrite each other.
            Directory.CreateDirectory(Path.Combine(Dir, "Tools", CStr(i)))
            File.Copy(Path.Combine(My.Application.Info.DirectoryPath, Files(i)), Path.Combine(Dir, "Tools", CStr(i), Path.GetFileName(Files(i))))
        Next
        Dim Tools As New SEAddinTools With {.SEVersion = SEVersion, .ToolPath = Dir}
        ' ReadTools is private, so it is called through reflection with language "de-DE" and True;
        ' it returns its errors as one string.
        Dim Errors = CStr(GetType(SEAddinTools).GetMethod("ReadTools", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Tools, {"de-DE", True}))
        Directory.Delete(Dir, True)
        Return (Tools, Errors)
    End Function

    Private Sub SetFake(ByVal Name As String, ByVal Index As Integer, ByVal Version As Integer)
        AppDomain.CurrentDomain.SetData("FakeName", Name)
        AppDomain.CurrentDomain.SetData("FakeIndex", Index)
        AppDomain.CurrentDomain.SetData("FakeVersion", Version)
    End Sub

    <Fact>
    Public Sub ReadToolsNumbersFreeToolsAndChecksLicensedOnes()
        Dim ToolDll As String = Path.Combine("Tools", "LanreBex.dll")
        SetFake("Fake", 0, 1)
        ' The test dll is read as a tool through the tool info class above, so it is found as the
        ' fake.
        Dim R = ReadTools(106, ToolDll, "ToolsAddin.Tests.dll")
        Assert.Equal(2, R.Tools.Count)
        Assert.True(R.Tools.ContainsKey(4))
        ' The free fake gets key 100 and needs no licence; the fit table tool at key 4 needs one,
        ' which the test setup does not have.
        Assert.False(R.Tools.Item(100).NeedsLicense)
        Assert.Equal(SEAddinToolInfo.LicenseStatus.LicenseOK, R.Tools.Item(100).Licensed)
        Assert.Equal(SEAddinToolInfo.LicenseStatus.LicenseNotFound, R.Tools.Item(4).Licensed)
        Assert.Equal("", R.Errors)

        ' Under version 105 the fit table tool is rejected, and the second copy of the test dll is
        ' reported as already loaded.
        R = ReadTools(105, ToolDll, "ToolsAddin.Tests.dll", "ToolsAddin.Tests.dll")
        Assert.False(R.Tools.ContainsKey(4))
        Assert.Contains("wrong tool version", R.Errors)
        Assert.Contains("""ToolsAddin.Tests.dll"" already loaded", R.Errors)

        SetFake("ClsTab", 4, 106)
        ' Same name and version as the fit table tool.
        Assert.Contains("(same name and version)", ReadTools(106, ToolDll, "ToolsAddin.Tests.dll").Errors)
        SetFake("Other", 4, 106)
        Assert.Contains("(same index)", ReadTools(106, ToolDll, "ToolsAddin.Tests.dll").Errors)
        SetFake("Other", 150, 106)
        ' Index 150 is outside the range ReadTools accepts.
        Assert.Contains("wrong tool index", ReadTools(106, "ToolsAddin.Tests.dll").Errors)
        SetFake("", 0, 106)
        ' An empty name is rejected.
        Assert.Contains("no tool name", ReadTools(106, "ToolsAddin.Tests.dll").Errors)
    End Sub

    <Fact>
    Public Sub ReleaseNotesHelpTakesHighestNumberAndNeedsTheFolder()
        Dim Docs As String = Path.Combine(Path.GetTempPath(), "docs" & Guid.NewGuid.ToString("N"))
        ' A missing folder gives "", and so does an empty one.
        Assert.Equal("", GetReleaseNotesHelp(Docs))
        Directory.CreateDirectory(Docs)
        Assert.Equal("", GetReleaseNotesHelp(Docs))
        File.WriteAllText(Path.Combine(Docs, "ReleaseInfo106.3.chm"), "")
        File.WriteAllText(Path.Combine(Docs, "ReleaseInfo106.12.chm"), "")
        File.WriteAllText(Path.Combine(Docs, "ReleaseInfo106.21.chm"), "")
        Assert.Equal(Path.Combine(Docs, "ReleaseInfo106.12.chm"), GetReleaseNotesHelp(Docs))
        Directory.Delete(Docs, True)
    End Sub

    <Fact>
    Public Sub LanguageIsUserThenSolidEdgeThenSystem()
        Dim App As New SolidEdgeFramework.Application
        Dim Key = Function() Registry.CurrentUser.CreateSubKey("Software\PBU\SE Tools")
        Dim Culture = Function() Registry.CurrentUser.OpenSubKey("Software\PBU\SE Tools").GetValue("DefaultCulture")
        Key().DeleteValue("DefaultCulture", False)
        ' With no user value, the Solid Edge language id decides: 1033 gives en-US, which is then
        ' written back to the user key.
        SolidEdgeInstallData.SEInstallData.LanguageID = 1033
        InitCommands(106, App)
        Assert.Equal("en-US", m_NLS.Language)
        Assert.Equal("en-US", Culture())

        Key().SetValue("DefaultCulture", "de-DE")
        ' A user value takes precedence over the Solid Edge language id.
        InitCommands(106, App)
        Assert.Equal("de-DE", m_NLS.Language)

        Key().DeleteValue("DefaultCulture")
        ' With no user value and this language id, the thread's UI culture is what gets stored.
        SolidEdgeInstallData.SEInstallData.LanguageID = 127
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("en-US")
        InitCommands(106, App)
        Assert.Equal("en-US", Culture())
        ' Restores the language id and DefaultCulture so later tests find the state they expect.
        SolidEdgeInstallData.SEInstallData.LanguageID = 1031
        Key().SetValue("DefaultCulture", "en-US")
    End Sub
End Class
