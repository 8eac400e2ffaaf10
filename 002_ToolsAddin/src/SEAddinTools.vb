' Finds plugin tool assemblies under a tools folder, records each one in a list sorted by tool
' index, and prepares them for the host application. GetPBUSETools drives the sequence: it reads
' licenses, then calls ReadTools, which uses GetToolFiles and GetToolObject to load each DLL and
' create its info and command objects. It then applies licenses with SetToolLicenses and calls
' InitializeTool on each enabled, licensed tool. Tools with index 0 get a free slot from 100 to
' 199 and count as licensed, while tools with an index below 100 need a license. Each tool's
' enabled flag lives in the LocalMachine registry under a key built from the version and the short
' name, and ToolPath and SEVersion must be set before GetPBUSETools runs.
Imports System.Text
Imports SolidEdgeFramework
Imports log4net

''' <summary>
''' Every tool in the SE Tools Addin is represented by a SEADdinToolInfo class in the SEAddinTools class.(sortet SortedList) 
''' </summary>
Class SEAddinTools
    ''' <summary>
    ''' Keyed by tool index; because the list is sorted, position i in Keys and Values follows
    ''' ascending index, and the Keys and Values accessors and every loop here rely on that.
    ''' </summary>
    Private _SEAddinTools As New SortedList(Of Integer, SEAddinToolInfo)
    ''' <summary>
    ''' Created on first use in GetLicenses and refilled on each call; GetPBUSETools reads its
    ''' LicenseCount right after that call, so it is set by then.
    ''' </summary>
    Private _ToolLicenses As VALRETIATools_Licenses
    Private _ToolPath As String
    ''' <summary>
    ''' Only the ToolPath setter assigns this; it stays Nothing until a valid directory is assigned,
    ''' and it then feeds GetHelpFile.
    ''' </summary>
    Private _HelpPath As String
    ''' <summary>
    ''' Logger named after this class; GetPBUSETools raises its level to Debug in test mode.
    ''' </summary>
    Private logger As ILog = LogManager.GetLogger(Reflection.MethodInfo.GetCurrentMethod().DeclaringType)

    Public Sub New()
        ' Starts at zero until the caller sets the version; ReadTools accepts licensed tools only
        ' when their version equals this value, so it must be set before GetPBUSETools.
        SEVersion = 0

        ' A dictionary object and collection class with a Key and a value as datatypes.
        ' For the Dictionary Class to work, you must know that each key added to the Dictionary Object must be unique.
        ' Collection and Dictionary do not allow duplicate entries.
        _SEAddinTools = New SortedList(Of Integer, SEAddinToolInfo)()

    End Sub

    ''' <summary>
    ''' Simple type names, without namespace, that GetToolObject looks for among the exported types
    ''' of each DLL.
    ''' </summary>
    Const VALRETIA_TOOL_INTERFACE_NAME As String = "VALRETIAToolInfo"
    Const VALRETIA_TOOL_COMMAND_INTERFACE_NAME As String = "VALRETIATool"

    Public ReadOnly Property Count As Integer
        Get
            Return _SEAddinTools.Count
        End Get
    End Property

    ''' <summary>
    ''' Read by ReadTools; an empty value makes ReadTools return "Directory not set" without
    ''' scanning.
    ''' </summary>
    Public Property ToolPath As String
        Get
            Return _ToolPath
        End Get
        Set(value As String)
            ' A folder named Tools, in any case, is kept as is and gets Docs as its sibling, e.g.
            ' ...\App\Tools gives help ...\App\Docs; any other folder is treated as the parent, so
            ' ...\App gives ...\App\Tools and ...\App\Docs. The Tools subfolder itself is not
            ' checked for existence here.
            If My.Computer.FileSystem.DirectoryExists(value) Then
                If My.Computer.FileSystem.GetName(value).ToLower = "tools" Then
                    _ToolPath = value
                    _HelpPath = System.IO.Path.Combine(System.IO.Directory.GetParent(_ToolPath).FullName(), "Docs")
                Else
                    _ToolPath = My.Computer.FileSystem.CombinePath(value, "Tools")
                    _HelpPath = System.IO.Path.Combine(value, "Docs")
                End If
            Else
                ' _HelpPath keeps its previous value in this case.
                _ToolPath = ""
            End If

        End Set
    End Property


    Public ReadOnly Property HelpPath As String
        Get
            Return _HelpPath
        End Get
    End Property

    ''' <summary>
    ''' Pieces of the registry key that GetEnabled and SetEnabled build; the trailing space and the
    ''' backslashes let plain concatenation form the path.
    ''' </summary>
    Const REG_KEY_TOOLS_BASE As String = "VALRETIA\SE Tools\Version "
    Const REG_KEY_TOOLS As String = "\Tools\"
    Const REG_TOOL_ENABLED As String = "Enabled"

    Private _SEVersion As Integer
    Public Property SEVersion As Integer
        Get
            Return _SEVersion
        End Get
        Set(value As Integer)
            _SEVersion = value
        End Set
    End Property

    ''' <summary>
    ''' The order matters: licenses are read first, ReadTools then fills the list and sets default
    ''' license states, and SetToolLicenses must run after ReadTools because it only touches tools
    ''' already keyed in the list. MyNLS supplies the localized warning texts.
    ''' </summary>
    Public Sub GetPBUSETools(ByVal SEAppl As SolidEdgeFramework.Application, ByVal MyCulture As String,
                            MyNLS As NLS, ByVal TestMode As Boolean)
        If TestMode Then
            ' Assumes the default log4net hierarchy repository, whose loggers are
            ' Hierarchy.Logger; the cast throws otherwise.
            Dim hier = CType(logger.Logger, log4net.Repository.Hierarchy.Logger)
            hier.Level = log4net.Core.Level.Debug
        End If

        GetLicenses(_SEVersion)

        logger.Info("Read tools...")
        logger.Debug("Look for Tools in: " & ToolPath)
        ' The True argument makes ReadTools cast the loaded objects to the tool interfaces instead
        ' of using late binding.
        Dim Errstring As String = ReadTools(MyCulture, True)
        logger.Info(Count.ToString & " Tools found.")
        If Not Errstring = "" Then logger.Warn("Errors: " & Errstring)

        logger.Info("InitTools...")
        ' init the tools that need an Init
        ' Note: each tool only has ONE VALRETIACreateTool class in the dll!
        Dim IsInit As Boolean
        ' When no licenses are found, no tool is initialised and Initalised is left untouched,
        ' including the license-free tools at index 100 and up.
        If _ToolLicenses.LicenseCount > 0 Then
            ' LicenseVersion is passed on as the version each license is tested against.
            SetToolLicenses(_ToolLicenses.LicenseVersion)

            For i = 0 To _SEAddinTools.Count - 1
                IsInit = False
                ' Disabled tools skip initialisation but still get Initalised = False and a debug
                ' line below.
                If _SEAddinTools.Values(i).Enabled Then
                    Try
                        ' LicenseNotFound and any other status fall through with IsInit False and
                        ' no message.
                        If _SEAddinTools.Values(i).Licensed = SEAddinToolInfo.LicenseStatus.LicenseOK Then
                            ' if tool enabled
                            ' then Init the command level tool class (only if license OK)
                            IsInit = _SEAddinTools.Values(i).Tool.InitializeTool(MyCulture, SEAppl)
                        ElseIf _SEAddinTools.Values(i).Licensed = SEAddinToolInfo.LicenseStatus.LicenseDateFail Then
                            logger.Warn(MyNLS.GetNLString("VALRETIAToolsAddin.LicensePeriod"))
                            MsgBox(MyNLS.GetNLString("VALRETIAToolsAddin.LicensePeriod"), , My.Application.Info.ProductName)
                            ' Leaving the loop here means the tools after this one are neither
                            ' initialised nor marked nor logged in this pass.
                            Exit For
                        ElseIf _SEAddinTools.Values(i).Licensed = SEAddinToolInfo.LicenseStatus.LicenseInvalid Then
                            logger.Warn(MyNLS.GetNLString("VALRETIAToolsAddin.LicenseInvalid", , _SEAddinTools.Values(i).ToolName))
                            MsgBox(MyNLS.GetNLString("VALRETIAToolsAddin.LicenseInvalid", , _SEAddinTools.Values(i).ToolName), , My.Application.Info.ProductName)
                            Exit For
                        End If
                    Catch ex As Exception
                        ' A failing InitializeTool only affects this tool; IsInit stays False and
                        ' the loop goes on.
                        logger.Error("InitializeTool " & _SEAddinTools.Values(i).ToolName & ": " & ex.Message)
                    End Try
                End If
                ' Recorded for every tool the loop reaches, so callers can tell which tools are
                ' ready to run.
                _SEAddinTools.Values(i).Initalised = IsInit
                logger.Debug("Tool (" & i & ") " & _SEAddinTools.Values(i).ToolName &
                    vbTab & "Tool #: " & _SEAddinTools.Keys(i).ToString() &
                    vbTab & "AssemblyName: " & _SEAddinTools.Values(i).AssName &
                    vbTab & "Version:" & _SEAddinTools.Values(i).VersionString &
                    vbTab & "UID:" & _SEAddinTools.Values(i).ToolKey &
                    vbTab & "License: " & _SEAddinTools.Values(i).Licensed.ToString &
                    vbTab & "Enable: " & _SEAddinTools.Values(i).Enabled.ToString &
                    vbTab & "initialized: " & IsInit.ToString())
            Next
        End If
    End Sub

    ''' <summary>
    ''' Re-reads each tool's enabled flag from the registry, for example after SetEnabled has
    ''' changed it.
    ''' </summary>
    Friend Sub RefreshEnabled()
        Dim i As Integer
        For i = 0 To _SEAddinTools.Count - 1
            _SEAddinTools.Values(i).Enabled = GetEnabled(_SEAddinTools.Values(i).ToolShortName, _SEAddinTools.Values(i).ToolSEVersion, _SEVersion)
        Next
    End Sub
    ''' <summary>
    ''' Builds one string from each tool's key and, for enabled tools only, from every command with
    ''' its group, icon, style and description, then hashes it, so enabling a tool or changing its
    ''' commands gives a different value. Groups, Icons, CommandStyles and Descriptions are indexed
    ''' in step with Commands and must be at least as long.
    ''' </summary>
    Friend Function GetToolsHashCode() As Integer
        Dim sb As New StringBuilder
        Dim i As Integer
        Dim j As Integer
        For i = 0 To _SEAddinTools.Count - 1
            With _SEAddinTools.Values(i)
                sb.Append(.ToolKey)
                If .Enabled Then
                    For j = 0 To .Commands.Count - 1
                        sb.Append(.Commands(j))
                        sb.Append(.Groups(j))
                        sb.Append(.Icons(j))
                        sb.Append(.CommandStyles(j).ToString())
                        sb.Append(.Descriptions(j).ToString())
                    Next
                End If
            End With
        Next
        ' String.GetHashCode can collide, so an unchanged value makes a change unlikely rather
        ' than impossible.
        Return sb.ToString().GetHashCode()
    End Function

    ''' <summary>
    ''' A version of zero or less falls back to the current version, so version-neutral tools share
    ''' the key of the running version. Missing or unreadable values leave the result True, so tools
    ''' are enabled by default.
    ''' </summary>
    Friend Function GetEnabled(ByVal ToolShortName As String, ByVal ToolVersion As Integer, ByVal CurrentSEVersion As Integer) As Boolean
        Dim _ConfigMach As New ConfigFile
        Dim RegString As String
        Dim ThisVersion As Integer
        Dim _Enable As Boolean = True
        If ToolVersion <= 0 Then
            ThisVersion = CurrentSEVersion
        Else
            ThisVersion = ToolVersion
        End If
        _ConfigMach.InitConfigMode(ConfigFile.ConfigMode.ConfigModeRegistry, "LocalMachine")
        ' For example, version 220 and short name "ABC" give "VALRETIA\SE Tools\Version
        ' 220\Tools\ABC", read from LocalMachine.
        RegString = REG_KEY_TOOLS_BASE & ThisVersion.ToString & REG_KEY_TOOLS & ToolShortName
        Try
            ' An empty default makes the Boolean cast throw when the value is absent, and the
            ' catch then keeps True; stored text such as "False" converts normally.
            _Enable = CType(_ConfigMach.GetConfigString(RegString, REG_TOOL_ENABLED, ""), Boolean)
        Catch ex As Exception
            'if not Enabled or cannot be read then do nothing. _Enabled is already set to "true"
        End Try
        _ConfigMach = Nothing
        Return _Enable
    End Function

    ''' <summary>
    ''' Writes the same key that GetEnabled reads, storing "True" or "False" from Boolean.ToString
    ''' so GetEnabled can convert it back; returns whatever SetConfigString reports.
    ''' </summary>
    Friend Function SetEnabled(ByVal Enable As Boolean, ByVal ToolShortName As String, ByVal ToolVersion As Integer, ByVal CurrentSEVersion As Integer) As Boolean
        Dim _ConfigMach As ConfigFile = New ConfigFile()
        Dim RegString As String
        Dim _Enable As Boolean = False
        Dim ThisVersion As Integer
        If ToolVersion <= 0 Then
            ThisVersion = CurrentSEVersion
        Else
            ThisVersion = ToolVersion
        End If
        _ConfigMach.InitConfigMode(ConfigFile.ConfigMode.ConfigModeRegistry, "LocalMachine")
        RegString = REG_KEY_TOOLS_BASE & ThisVersion.ToString() & REG_KEY_TOOLS & ToolShortName
        _Enable = _ConfigMach.SetConfigString(RegString, REG_TOOL_ENABLED, Enable.ToString())
        _ConfigMach = Nothing
        Return _Enable
    End Function

    ''' <summary>
    ''' Walks the license slots 0 to MaxIndex - 1; each license with a non-blank name whose LicIndex
    ''' matches a tool index in the list overwrites that tool's Licensed state with the result of
    ''' TestLicense1, tested at the current time. Licenses for tools that are not loaded are
    ''' ignored, and tools without a matching license keep the state ReadTools gave them.
    ''' </summary>
    Public Sub SetToolLicenses(ByVal ThisVersion As Integer)
        If _ToolLicenses Is Nothing Then Return
        Dim Index As Integer

        Dim ToolKey As Integer

        For i = 0 To _ToolLicenses.MaxIndex - 1
            With _ToolLicenses(i)
                If Not .LicName = "" Then
                    ToolKey = _ToolLicenses(i).LicIndex
                    ' IndexOfKey returns -1 when no tool has this key, which the test below
                    ' screens out.
                    Index = _SEAddinTools.IndexOfKey(ToolKey)
                    If Index >= 0 Then
                        ' is license for an existing tool
                        With _SEAddinTools.Values(Index)
                            .Licensed = _ToolLicenses.TestLicense1(ToolKey, ThisVersion, .ToolKey, Now)
                        End With
                    End If
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' SortedList.Add throws on a duplicate key, so ReadTools checks ContainsKey or finds a free
    ''' index before calling this.
    ''' </summary>
    Public Sub AddNew(ByVal Key As Integer)

        _SEAddinTools.Add(Key, New SEAddinToolInfo)

    End Sub

    Public Function ContainsKey(ByVal ToolKey As Integer) As Boolean
        Return _SEAddinTools.ContainsKey(ToolKey)

    End Function

    Public Function IndexOfKey(ByVal ToolKey As Integer) As Integer
        Return _SEAddinTools.IndexOfKey(ToolKey)

    End Function


    '==========================
    '===== Index methods ======
    '==========================
    ''' <summary>
    ''' Returns the SEAddinToolInfo at ToolKey.
    ''' </summary>
    ''' <param name="ToolKey"> SortedList(Of Integer,SEAddinToolInfo) index </param>
    ''' <returns>return a SEAddinToolInfo</returns>
    ''' <remarks>ToolKey is the Key for a tool, NOT the index in the SortedList</remarks>
    Public Function Item(ByVal ToolKey As Integer) As SEAddinToolInfo
        Return _SEAddinTools(ToolKey)
    End Function
    ''' <summary>
    ''' Keys and Values take a position from 0 to Count - 1, not a tool index; Item takes the tool
    ''' index and throws KeyNotFoundException for an unknown one.
    ''' </summary>
    Public Function Keys(ByVal index As Integer) As Integer
        Return _SEAddinTools.Keys(index)
    End Function
    Public Function Values(ByVal index As Integer) As SEAddinToolInfo
        Return _SEAddinTools.Values(index)
    End Function

    ''' <summary>
    ''' Looks for a file named after the short name plus the version, e.g. "ABC" and 220 give
    ''' ABC220.chm in HelpPath; returns an empty string if that file does not exist.
    ''' </summary>
    Private Function GetHelpFile(ByVal HelpPath As String, ByVal ShortName As String, ByVal SEVersion As Integer) As String
        logger.Debug(Reflection.MethodInfo.GetCurrentMethod().Name)
        Dim FileName As String = ShortName & SEVersion.ToString() & ".chm"
        If System.IO.File.Exists(System.IO.Path.Combine(HelpPath, FileName)) Then
            Return System.IO.Path.Combine(HelpPath, FileName)
        End If
        Return ""
    End Function


    ''' <summary>
    ''' Open all license files and collect the licenses from this computer
    ''' </summary>
    ''' <param name="CurrentSeVersion"></param>
    Private Sub GetLicenses(ByVal CurrentSeVersion As Integer)
        logger.Debug(Reflection.MethodInfo.GetCurrentMethod().Name)
        ' The license object is kept across calls, but all licenses are read anew each time.
        If _ToolLicenses Is Nothing Then
            _ToolLicenses = New VALRETIATools_Licenses()
        End If
        _ToolLicenses.ReadAllLicenses(CurrentSeVersion)
    End Sub

    ''' <summary>
    ''' return the list of all files in Tools direktory and its subdirektories
    ''' </summary>
    Private Sub GetToolFiles(ByVal StartDir As String, ByRef FileList As Collections.ObjectModel.Collection(Of String))
        logger.Debug(Reflection.MethodInfo.GetCurrentMethod().Name)

        Try
            ' Searches recursively for *.dll; any path that contains "interop" in any case,
            ' including in a folder name, is skipped, so interop assemblies are not loaded as
            ' tools.
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(StartDir, FileIO.SearchOption.SearchAllSubDirectories, "*.dll")
                If foundFile.ToLower.Contains("interop") Then Continue For
                FileList.Add(foundFile)
            Next
        Catch ex As Exception
            ' A missing or unreadable Tools folder is reported to the user, and ReadTools then
            ' goes on with whatever the list holds.
            logger.Error("Tools directory?")
            MsgBox("Tools directory? " & vbNewLine & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the collected problems, one per line, or an empty string when there were none; DLLs
    ''' without an info type are skipped without a message.
    ''' </summary>
    Private Function ReadTools(ByVal Culture As String, ByVal UseExactType As Boolean) As String
        ' start in Tools directory, colect every subdirectory in ToolsArray

        Dim ToolInfoObject As Object = Nothing
        Dim ToolObject As Object = Nothing
        Dim ToolInfo As VALRETIATool.VALRETIAToolInterfaces.IPBUToolInfo = Nothing
        Dim Tool As VALRETIATool.VALRETIAToolInterfaces.IPBUTool = Nothing
        Dim AssName As String = ""
        Dim AssVersion As String = ""
        Dim ToolIndex As Integer
        Dim ToolSEVersion As Integer = 0
        Dim ToolKey As String = ""
        Dim ToolShortName As String = ""

        logger.Debug(Reflection.MethodInfo.GetCurrentMethod().Name)
        ' Find all run time tools in Tools directory
        ' Read all info from Tool object and Tool info object
        ' Create SEAddinTools(of SEAddinToolInfo)

        ' Index start at 100

        Dim allfiles As New Collections.ObjectModel.Collection(Of String)
        If _ToolPath = "" Then
            Return "Directory not set"
        End If
        GetToolFiles(_ToolPath, allfiles)
        Dim newerr As String = ""

        For Each foundfile As String In allfiles
            ' Reset before each file so values from the previous DLL do not carry over;
            ' GetToolObject also clears both objects.
            ToolObject = Nothing
            GetToolObject(foundfile, ToolInfoObject, ToolObject, AssName, AssVersion)
            If ToolInfoObject Is Nothing Then Continue For
            ToolShortName = ""
            ToolSEVersion = 0
            ToolInfo = Nothing
            Tool = Nothing
            ' The typed path sets ToolInfo and Tool, which the later GetToolIndex call and
            ' GetValuesFromVALRETIATool use; any failure here leaves ToolShortName empty, so the
            ' file ends in the "no tool name" message.
            If UseExactType Then
                Try
                    ToolInfo = DirectCast(ToolInfoObject, VALRETIATool.VALRETIAToolInterfaces.IPBUToolInfo)
                    Tool = DirectCast(ToolObject, VALRETIATool.VALRETIAToolInterfaces.IPBUTool)
                    ToolInfo.SetLanguage(Culture)
                    ToolShortName = ToolInfo.GetToolShortName()
                    ToolSEVersion = ToolInfo.GetToolSEVersion()
                    ToolKey = ToolInfo.GetToolKey()
                    ToolInfoObject = Nothing
                Catch ex As Exception
                End Try
            Else
                ' Late-bound calls on the info object; a missing member throws and is swallowed
                ' the same way.
                Try
                    ToolShortName = ToolInfoObject.GetToolShortName()
                    ToolSEVersion = ToolInfoObject.GetToolSEVersion()
                    ToolKey = ToolInfoObject.GetToolKey()
                Catch ex As Exception
                End Try
            End If
            If Not ToolShortName = "" Then
                If UseExactType Then
                    ToolIndex = ToolInfo.GetToolIndex()
                Else
                    ToolIndex = ToolInfoObject.GetToolIndex()
                End If
                ' Index 0 means the tool asks for no fixed slot, so the first free index from 100
                ' up is taken, e.g. with 100 and 101 in use the tool gets 102. The search stops
                ' past 200 and only indexes below 200 are used, so at most 100 such tools fit.
                If (ToolIndex = 0) Then
                    ToolIndex = 100
                    While _SEAddinTools.ContainsKey(ToolIndex)
                        ToolIndex += 1
                        If ToolIndex > 200 Then Exit While
                    End While
                    Dim AlreadyLoaded As Boolean = False
                    ' A tool is refused when an entry with the same assembly file name or the same
                    ' short name is already in the list; only the first match is reported.
                    For i As Integer = 0 To _SEAddinTools.Count - 1
                        ' check if already in list
                        If _SEAddinTools.Values(i).AssName = AssName Then
                            newerr = newerr & vbNewLine & """" & AssName & """ already loaded, file: " &
                                foundfile & "(" & _SEAddinTools.Values(i).AssName & ")"
                            AlreadyLoaded = True
                            Exit For
                        End If

                        If _SEAddinTools.Values(i).ToolShortName = ToolShortName Then
                            newerr = newerr & vbNewLine & """" & ToolShortName &
                                """ double tool name, file: " & foundfile & "(" & _SEAddinTools.Values(i).AssName & ")"
                            AlreadyLoaded = True
                            Exit For
                        End If

                    Next
                    If ToolIndex < 200 And Not AlreadyLoaded Then
                        AddNew(ToolIndex)
                        GetValuesFromVALRETIATool(_SEAddinTools.Item(ToolIndex), ToolIndex, ToolInfo, Tool, AssName, AssVersion, ToolKey, ToolShortName, ToolSEVersion)

                        ' Now add the info to the SEAddinToolsInfoClass
                        With _SEAddinTools.Item(ToolIndex)
                            ' Tools in the auto-assigned range need no license and start as
                            ' LicenseOK.
                            .NeedsLicense = False
                            .Licensed = SEAddinToolInfo.LicenseStatus.LicenseOK
                        End With
                    End If

                ElseIf ToolIndex < 100 Then
                    If ToolSEVersion = SEVersion Then
                        If Not _SEAddinTools.ContainsKey(ToolIndex) Then
                            Dim AlreadyLoaded As Boolean = False
                            For i As Integer = 0 To _SEAddinTools.Count - 1
                                ' check if already in list
                                If _SEAddinTools.Values(i).AssName = AssName Then
                                    newerr = newerr & vbNewLine & """" & AssName & """ already loaded, file: " &
                                        foundfile & "(" & _SEAddinTools.Values(i).AssName & ")"
                                    AlreadyLoaded = True
                                    Exit For
                                End If

                                If _SEAddinTools.Values(i).ToolShortName = ToolShortName Then
                                    newerr = newerr & vbNewLine & """" & ToolShortName &
                                        """ double tool name, file: " & foundfile & "(" & _SEAddinTools.Values(i).AssName & ")"
                                    AlreadyLoaded = True
                                    Exit For
                                End If

                            Next
                            If Not AlreadyLoaded Then
                                AddNew(ToolIndex)
                                GetValuesFromVALRETIATool(_SEAddinTools.Item(ToolIndex), ToolIndex, ToolInfo, Tool, AssName, AssVersion, ToolKey, ToolShortName, ToolSEVersion)
                                ' Now add the info to the SEAddinToolsInfoClass
                                With _SEAddinTools.Item(ToolIndex)
                                    ' Starts as LicenseNotFound until SetToolLicenses finds a
                                    ' matching license.
                                    .NeedsLicense = True
                                    .Licensed = SEAddinToolInfo.LicenseStatus.LicenseNotFound
                                End With
                            End If

                        Else
                            ' check if version newer than old
                            With _SEAddinTools.Item(ToolIndex)
                                ' The slot is already taken: the same short name with a higher
                                ' version replaces the entry in place, the same version is
                                ' reported as a duplicate, a lower version is ignored silently,
                                ' and a different name is reported as an index clash.
                                If ToolShortName = .ToolShortName Then
                                    If ToolSEVersion > .ToolSEVersion Then
                                        ' The old command object is dropped before the new values
                                        ' are copied in.
                                        .Tool = Nothing
                                        GetValuesFromVALRETIATool(_SEAddinTools.Item(ToolIndex), ToolIndex, ToolInfo, Tool, AssName, AssVersion, ToolKey, ToolShortName, ToolSEVersion)

                                        .NeedsLicense = True
                                        .Licensed = SEAddinToolInfo.LicenseStatus.LicenseNotFound
                                    ElseIf ToolSEVersion = .ToolSEVersion Then
                                        newerr = newerr & vbNewLine & """" & AssName & """ already loaded (same name and version), " & foundfile & " (" & AssVersion & ")"
                                    End If
                                    'else do nothing, the one already loaded has a greater version no.
                                Else
                                    newerr = newerr & vbNewLine & """" & AssName & """ already loaded (same index), " & foundfile & " (" & AssVersion & ")"
                                End If

                            End With
                        End If

                    Else
                        newerr = newerr & vbNewLine & """" & AssName & """ wrong tool version, " & foundfile & " (" & ToolSEVersion & ")"
                    End If
                Else
                    ' Indexes of 100 and above are only assigned automatically and are never
                    ' accepted when a tool requests them.
                    newerr = newerr & vbNewLine & """" & AssName & """ wrong tool index, " & foundfile & " (" & ToolIndex & ")"
                End If
            Else
                newerr = newerr & vbNewLine & """" & AssName & """ no tool name fount, " & foundfile & " (" & ToolIndex & ")"
            End If
        Next
        Return newerr
    End Function

    ''' <summary>
    ''' Takes all relevant information from VALRETIATool.
    ''' </summary>
    ''' <param name="ThisInfo">The SEAddinToolInfo class to be filled.</param>
    ''' <param name="Index">An optional parameter for the SortedList Index.</param>
    ''' <param name="ToolInfo">The VALRETIAToolInfo interface from Tool class.</param>
    ''' <param name="Tool">The VALRETIATool interface from Tool class.</param>
    ''' <param name="ToolAsmName">The assembly name </param>
    ''' <param name="ToolVersionString">The assembly version string</param>
    ''' <param name="ToolKey">The VALRETIATool Key</param>
    ''' <param name="ToolShortName">A short name for tool (max 8)</param>
    ''' <param name="ToolSEVersion">The SE version the tool was compiled for</param>
    Private Sub GetValuesFromVALRETIATool(ByVal ThisInfo As SEAddinToolInfo, ByVal Index As Integer, ByVal ToolInfo As VALRETIATool.VALRETIAToolInterfaces.IPBUToolInfo, ByVal Tool As VALRETIATool.VALRETIAToolInterfaces.IPBUTool, ByVal ToolAsmName As String,
                                    ByVal ToolVersionString As String, ByVal ToolKey As String, ByVal ToolShortName As String, ByVal ToolSEVersion As Integer)
        logger.Debug(Reflection.MethodInfo.GetCurrentMethod().Name)
        With ThisInfo
            .AssName = ToolAsmName
            .VersionString = ToolVersionString
            .ToolKey = ToolKey
            .ToolShortName = ToolShortName
            ' Name and description come from the info object, so ToolInfo must be the cast
            ' interface set by ReadTools.
            .ToolName = ToolInfo.GetToolName()
            .ToolDescription = ToolInfo.GetToolDescription()
            .ToolSEVersion = ToolSEVersion
            .ToolIndex = Index
            ' The enabled flag uses the tool's own version for the registry key, falling back to
            ' the current one, while the help file below is looked up with the current version.
            .Enabled = GetEnabled(ToolShortName, ToolSEVersion, _SEVersion)
            .ToolHelpFile = GetHelpFile(_HelpPath, ToolShortName, _SEVersion)
            ' Stored so GetPBUSETools can call InitializeTool on it later.
            .Tool = Tool
        End With
    End Sub

    ''' <summary>
    ''' Loads one DLL and creates instances of its exported types whose simple name matches one of
    ''' the two constants, returning them through the ByRef parameters; if several types share a
    ''' name, the last one wins. Both objects are Nothing when loading fails or no such type exists,
    ''' and ReadTools treats a Nothing info object as the signal to skip the file.
    ''' </summary>
    Private Sub GetToolObject(ByRef thisFile As String, ByRef ToolInfoObject As Object, ByRef ToolObject As Object, ByRef AssName As String, ByRef AssVersion As String)
        logger.Debug(Reflection.MethodInfo.GetCurrentMethod().Name)
        ToolInfoObject = Nothing
        ToolObject = Nothing
        Dim assembly As Reflection.Assembly
        Dim types As System.Type()
        Try
            ' A DLL that is not a .NET assembly throws here; the message is logged and shown, and
            ' the file is skipped.
            assembly = Reflection.Assembly.LoadFrom(thisFile)
        Catch ex As Exception
            logger.Fatal("not a managed assembly: " & ex.Message)
            MsgBox(ex.Message)
            Return
        End Try
        Dim assemblyName As Reflection.AssemblyName = assembly.GetName()
        Try
            ' Only public types are considered; a type that cannot be loaded, for example because
            ' of a missing dependency, throws and skips the whole file.
            types = assembly.GetExportedTypes()
        Catch ex As Exception
            logger.Fatal(ex.Message)
            Return
        End Try

        For Each tipe As System.Type In types
            ' Resolves the same type again from the assembly so it can be instantiated.
            Dim toolType As System.Type = assembly.GetType(tipe.FullName)
            If tipe.Name = VALRETIA_TOOL_INTERFACE_NAME Then
                Try
                    ' Needs a public parameterless constructor; a throw is shown to the user and
                    ' leaves the object Nothing.
                    ToolInfoObject = Activator.CreateInstance(toolType)
                    ' AssName is the manifest module file name, e.g. Tool.dll, which ReadTools
                    ' uses for duplicate checks; AssVersion is the full display name, which
                    ' includes the version.
                    AssName = assembly.ManifestModule.Name
                    AssVersion = assembly.FullName
                Catch ex As Exception
                    logger.Error("Error loading ToolInfo:" & vbNewLine & thisFile & vbNewLine & ex.Message)
                    MsgBox("Error loading ToolInfo:" & vbNewLine & thisFile & vbNewLine & ex.Message)
                End Try
            ElseIf tipe.Name = VALRETIA_TOOL_COMMAND_INTERFACE_NAME Then
                Try
                    ToolObject = Activator.CreateInstance(toolType)
                Catch ex As Exception
                    logger.Error("Error loading Tool:" & vbNewLine & thisFile & vbNewLine & ex.Message)
                    MsgBox("Error loading Tool:" & vbNewLine & thisFile & vbNewLine & ex.Message)
                End Try
            End If
        Next
        ' Without an info object the command object is discarded too, so a DLL that has only a
        ' command type yields nothing.
        If ToolInfoObject Is Nothing Then
            logger.Debug(Reflection.MethodInfo.GetCurrentMethod().Name & " (No VALRETIATool): " & types.Length & " types in " & assembly.FullName)
            ToolObject = Nothing
            types = Nothing
            assemblyName = Nothing
            assembly = Nothing
        Else
            logger.Debug(Reflection.MethodInfo.GetCurrentMethod().Name & " (VALRETIATool): " & types.Length & " types in " & assembly.FullName)
        End If
    End Sub

End Class

''' <summary>
''' Declares the ANSI LoadLibrary entry point of kernel32 for loading a native library directly,
''' with the returned handle typed as a 32-bit Integer.
''' </summary>
Module Win32
    ' ReSharper disable once InconsistentNaming
    Public Declare Function api_LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByVal lpLibFileName As String) As Integer
End Module
