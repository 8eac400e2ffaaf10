' Builds the layout of add-in commands on the Solid Edge ribbon, per environment, group and
' position. cEnvironmentInfos maps lowercased environment catids to cEnvironmentInfo entries.
' SetupEnvironments crosses the shared m_Environments with the tools in m_AddinTools, asks each
' usable tool which commands belong to an environment, and files each command into a named group.
' SEAddinToolInfo describes one tool: its names, licence state, and per-command lists copied from
' the tool object when Initalised is set True. Tool must therefore be assigned before Initalised,
' and tools must be initialised before SetupEnvironments runs, or their command lists are empty.
Imports VALRETIATool.VALRETIAToolInterfaces
Imports SolidEdgeFramework

Friend Class cEnvironmentInfos
    ''' <summary>
    ''' Keyed by lowercased catid, so Keys(index) and Values(index) share the list's sorted order.
    ''' </summary>
    Private _SeEnvInfos As SortedList(Of String, cEnvironmentInfo)
    Public Sub New()
        _SeEnvInfos = New SortedList(Of String, cEnvironmentInfo)
    End Sub
    Public ReadOnly Property Count As Integer
        Get
            Count = _SeEnvInfos.Count()
        End Get

    End Property
    Public Sub AddEnvironment(ByVal EnvironmentName As String, ByVal EnvironmentID As String)
        ' Environmentkey is catid
        Dim newEnvironment As cEnvironmentInfo
        Dim key As String
        ' Lowercasing makes catids that differ only in case one entry; the first name given is
        ' kept.
        key = EnvironmentID.ToLower
        'Add to collection only if not alreadys there
        If Not _SeEnvInfos.ContainsKey(key) Then
            newEnvironment = New cEnvironmentInfo
            newEnvironment.ID = key
            newEnvironment.Name = EnvironmentName
            _SeEnvInfos.Add(key, newEnvironment)
            ' Groups is created here, so AddGroupByKey and CommandCount can rely on it for every
            ' environment added this way.
            _SeEnvInfos(key).Groups = New SortedList(Of Integer, cGroupInfo)
        End If
    End Sub

    Public Function ContainsKey(ByVal envKey As String) As Boolean
        Return _SeEnvInfos.ContainsKey(envKey.ToLower())
    End Function

    ''' <summary>
    ''' Unlike ContainsKey, the key is passed unchanged, so callers must lowercase it; any other
    ''' case raises KeyNotFoundException from SortedList.
    ''' </summary>
    Public Function Item(ByVal envKey As String) As cEnvironmentInfo
        Return _SeEnvInfos.Item(envKey)
    End Function

    ''' <summary>
    ''' Index runs from 0 to Count - 1 in sorted key order, matching Values(index).
    ''' </summary>
    Public Function Keys(ByVal index As Integer) As String
        Return _SeEnvInfos.Keys(index)
    End Function

    Public Function Values(ByVal index As Integer) As cEnvironmentInfo
        Return _SeEnvInfos.Values(index)
    End Function

    Friend Sub SetupEnvironments()

        ' The outer loop runs over environments and the inner loop over tools, so groups get their
        ' names in tool order within each environment.
        For index As Integer = 0 To (m_Environments.Count - 1)
            Dim Key As String = m_Environments.Keys(index)
            For toolidx As Integer = 0 To (m_AddinTools.Count - 1)
                ' A tool is used only when it is enabled, its status is LicenseOK, and its
                ' Commands list is non-empty.
                If _
                    (m_AddinTools.Values(toolidx).Enabled And _
                     m_AddinTools.Values(toolidx).Licensed = SEAddinToolInfo.LicenseStatus.LicenseOK) _
                    AndAlso m_AddinTools.Values(toolidx).Commands.Count > 0 _
                        Then
                    Dim AddInToolIndex As Integer = m_AddinTools.Keys(toolidx)
                    Dim Commandarray As System.Collections.ObjectModel.Collection(Of Integer)
                    ' The tool returns indexes into its own per-command lists; Nothing means it
                    ' has no commands in this environment.
                    Commandarray = m_AddinTools.Values(toolidx).Tool.GetEnvironmentCommands(Key)
                    If Commandarray IsNot Nothing Then
                        For Each CommandIndex As Short In Commandarray

                            Dim GroupIdx As Integer
                            Dim cmdInGroupIdx As Integer
                            Dim grs() As String = Nothing
                            Dim grpKey As Integer
                            Try
                                ' A group spec reads "name:group:position". For example,
                                ' "Measure:3:2" gives GroupIdx 3 and cmdInGroupIdx 2, while a bare
                                ' "Measure" gives 1 and 1. A non-numeric part or a bad index
                                ' throws, and the catch below drops only that command.
                                grs = m_AddinTools.Values(toolidx).Groups(CommandIndex).Split(New Char() {":"c})
                                If (grs.Length > 1) Then
                                    GroupIdx = CType(grs(1), Integer)
                                Else : GroupIdx = 1
                                End If
                                If (grs.Length > 2) Then
                                    cmdInGroupIdx = CType(grs(2), Integer)
                                Else : cmdInGroupIdx = 1
                                End If
                                ' Commands with an empty group name all collect in one group
                                ' called "Unknown".
                                If grs(0) = "" Then
                                    grs(0) = "Unknown"
                                End If
                                ' The returned key can differ from GroupIdx, because a group whose
                                ' name already exists keeps its key. The command must go under the
                                ' returned key.
                                grpKey = m_Environments.Item(Key).AddGroupByKey(GroupIdx, grs(0))
                                m_Environments.Item(Key.ToLower).Groups(grpKey).AddCommandByKey(cmdInGroupIdx, AddInToolIndex, CommandIndex)


                            Catch ex As Exception
                            End Try
                        Next
                    End If

                End If
            Next
        Next

    End Sub


End Class

''' <summary>
''' Holds one environment's groups. The arrays hold one entry per ribbon button and are read
''' together by the same position, 0 to CommandCount - 1.
''' </summary>
Friend Class cEnvironmentInfo
    Private _Name As String
    Private _ID As String
    Friend Groups As SortedList(Of Integer, cGroupInfo)
    Friend GroupNames() As String
    Friend Buttons() As CommandBarButton
    Friend CommandIds() As Integer
    ''' <summary>
    ''' Holds the IDs Solid Edge assigned to the buttons. The add-in's own IDs are kept in
    ''' CommandIds.
    ''' </summary>
    Friend SECommandIds() As Integer
    Friend CommandIcons() As String
    Friend CommandStyles() As Integer

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property


    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property



    ''' <summary>
    ''' Recomputed on every read as the sum of the group sizes. For example, groups holding 2 and 3
    ''' commands give 5.
    ''' </summary>
    Public ReadOnly Property CommandCount() As Integer
        Get
            CommandCount = 0
            For index As Integer = 0 To (Groups.Values.Count - 1)
                CommandCount += Groups.Values(index).CmdList.Count
            Next
        End Get
    End Property


    ''' <summary>
    ''' Because this is declared Overloads rather than Overrides, it runs only through a
    ''' cEnvironmentInfo reference. Through an Object reference, the base ToString runs.
    ''' </summary>
    Public Overloads Function ToString() As String
        Return Name & "(" & ID & ")"
    End Function

    ''' <summary>
    ''' If a group with the same name exists, its key is returned whatever GroupKey is. Otherwise
    ''' keys are tried from GroupKey upward. For example, with keys 1 and 2 taken, GroupKey 1 yields
    ''' 3.
    ''' </summary>
    Public Function AddGroupByKey(ByVal GroupKey As Integer, ByVal Groupname As String) As Integer
        Dim grp As Integer = GroupKey


        AddGroupByKey = 0
        For index As Integer = 0 To (Groups.Count - 1)
            If Groups.Values(index).GroupName = Groupname Then
                AddGroupByKey = Groups.Keys(index)
                Exit Function
            End If
        Next index

        'Generate a key that is not already in use.
        While Groups.ContainsKey(grp) = True
            'Find a key to use.
            grp = grp + 1
            ' Probing stops at 101. If 101 is also taken, Groups.Add raises ArgumentException,
            ' which the caller's catch absorbs.
            If grp > 100 Then Exit While
        End While
        Groups.Add(grp, New cGroupInfo)
        Groups(grp).GroupName = Groupname
        AddGroupByKey = grp

    End Function
End Class

Friend Class cGroupInfo
    Friend GroupName As String
    Friend CmdList As SortedList(Of Integer, cCommandInfo)

    Public Sub New()
        CmdList = New SortedList(Of Integer, cCommandInfo)
    End Sub


    Public Overrides Function ToString() As String
        Return GroupName
    End Function
    ''' <summary>
    ''' A command whose CombinedID is already in the group returns its existing key, so a command is
    ''' listed at most once per group.
    ''' </summary>
    Friend Function AddCommandByKey(ByVal CommandInGroupKey As Integer, ByVal ToolIndex As Integer,
     ByVal CommandIndex As Short) As Integer
        Dim i As Integer
        Dim cmd As Integer
        'Check if in list already
        AddCommandByKey = 0
        Dim cci As New cCommandInfo
        cci.ToolID = ToolIndex
        cci.CommandID = CommandIndex
        For i = 0 To (CmdList.Count - 1)
            If CmdList.Values(i).CombinedID = cci.CombinedID Then
                AddCommandByKey = CmdList.Keys(i)
                Exit Function
            End If
        Next i

        'Generate a key that is not already in use.
        cmd = 0
        ' Keys are taken as the lowest free integer from 0. Nothing is removed, so this gives
        ' insertion order 0, 1, 2 and so on.
        While CmdList.ContainsKey(cmd) = True
            'Find a key to use.
            cmd = cmd + 1
            If cmd > 100 Then Exit While
        End While
        CmdList.Add(cmd, cci)
        AddCommandByKey = cmd
    End Function
End Class

''' <summary>
''' Pairs a tool index with that tool's command index.
''' </summary>
Friend Class cCommandInfo
    Private _ToolID As Integer
    Private _CommandID As Short

    Public Property ToolID() As Integer
        Get
            Return _ToolID
        End Get
        Set(ByVal value As Integer)
            _ToolID = value
        End Set
    End Property


    Public Property CommandID() As Short
        Get
            Return _CommandID
        End Get
        Set(ByVal value As Short)
            _CommandID = value
        End Set
    End Property

    Public ReadOnly Property CombinedID() As Integer
        Get
            Return CombineCommandID(_ToolID, _CommandID)
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "T:" & _ToolID.ToString & "C" & _CommandID
    End Function

    ''' <summary>
    ''' Packs the two indexes as ToolIndex * 100 + CommandIndex. For example, tool 3 and command 7
    ''' give 307, and 307 \ 100 * 100 = 300 recovers the tool part. This is unambiguous only while
    ''' CommandIndex stays below 100. A negative ToolIndex yields -CommandIndex.
    ''' </summary>
    Private Function CombineCommandID(ByVal ToolIndex As Integer, ByVal CommandIndex As Integer) As Integer
        If ToolIndex < 0 Then
            CombineCommandID = -CommandIndex
        Else
            CombineCommandID = ToolIndex * 100 + CommandIndex
        End If
    End Function

End Class
''' <summary>
''' Describes one tool: its names, licence and enable state, and lists filled in command-index order
''' from the IPBUTool.
''' </summary>
Friend Class SEAddinToolInfo
    Private _ShortName As String
    Private _NeedsLicense As Boolean = False
    Private _Initialized As Boolean = False
    Private _ToolKey As String
    Private _ToolName As String
    Private _ToolDescription As String
    Private _ToolIndex As Integer
    Private _Licensed As LicenseStatus
    Private _Enabled As Boolean
    Private _ToolHelpFile As String
    Private _Groups As List(Of String)
    Private _Commands As List(Of String)
    Private _Descriptions As List(Of String)
    Private _Icons As List(Of String)
    Private _CommandStyles As List(Of Integer)
    Private _AssName As String
    Private _VersionString As String
    Private _ToolSEVersion As Integer

    Private _Tool As IPBUTool


    ''' <summary>
    ''' Only LicenseOK lets SetupEnvironments place a tool's commands. A new instance reads
    ''' LicenseOK, since that is the enum's zero value.
    ''' </summary>
    Public Enum LicenseStatus
        LicenseInvalid = -1
        LicenseOK = 0
        LicenseNotFound = 1
        LicenseVersionFail = 2
        LicenseDateFail = 3
        LicenseNoTool = 4
    End Enum

    Public Sub New()
        ' The names start as empty strings so that ToolShortName can fill them later.
        ToolName = ""
        ToolDescription = ""
        ToolIndex = 0
        Enabled = True
        Groups = New List(Of String)
        Commands = New List(Of String)
        Descriptions = New List(Of String)
        Icons = New List(Of String)
        CommandStyles = New List(Of Integer)
    End Sub

    Public Property ToolKey() As String
        Get
            Return _ToolKey
        End Get
        Set(ByVal value As String)
            _ToolKey = value
        End Set
    End Property

    Public Property ToolShortName() As String
        Get
            Return _ShortName
        End Get
        Set(ByVal value As String)
            _ShortName = value
            ' Fills in the name and description only when they are still empty. A short name "ABC"
            ' set first becomes all three, but an explicit ToolName set earlier is kept.
            If _ToolName = "" Then _ToolName = _ShortName
            If _ToolDescription = "" Then _ToolDescription = _ShortName
        End Set
    End Property

    Public Property ToolName() As String
        Get
            Return _ToolName
        End Get
        Set(ByVal value As String)
            _ToolName = value
        End Set
    End Property

    Public Property ToolDescription() As String
        Get
            Return _ToolDescription
        End Get
        Set(ByVal value As String)
            _ToolDescription = value
        End Set
    End Property

    Public Property ToolIndex() As Integer
        Get
            Return _ToolIndex
        End Get
        Set(ByVal value As Integer)
            _ToolIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Once True, this can no longer be changed. Setting True marks the tool LicenseInvalid until
    ''' Licensed is assigned, and setting False while still False resets the status to LicenseOK.
    ''' </summary>
    Public Property NeedsLicense() As Boolean
        Get
            Return _NeedsLicense
        End Get
        Set(ByVal value As Boolean)
            If Not _NeedsLicense Then
                _NeedsLicense = value
                If _NeedsLicense Then
                    _Licensed = LicenseStatus.LicenseInvalid
                Else
                    _Licensed = LicenseStatus.LicenseOK
                End If
            End If
        End Set
    End Property

    Public Property Licensed() As LicenseStatus
        Get
            Return _Licensed
        End Get
        Set(ByVal value As LicenseStatus)
            _Licensed = value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            _Enabled = value
        End Set
    End Property


    Public Property ToolHelpFile() As String
        Get
            Return _ToolHelpFile
        End Get
        Set(ByVal value As String)
            _ToolHelpFile = value
        End Set
    End Property

    Public Property Groups() As List(Of String)
        Get
            Return _Groups
        End Get
        Set(ByVal value As List(Of String))
            _Groups = value
        End Set
    End Property
    Public Property Commands() As List(Of String)
        Get
            Return _Commands
        End Get
        Set(ByVal value As List(Of String))
            _Commands = value
        End Set
    End Property
    Public Property Descriptions() As List(Of String)
        Get
            Return _Descriptions
        End Get
        Set(ByVal value As List(Of String))
            _Descriptions = value
        End Set
    End Property
    Public Property Icons() As List(Of String)
        Get
            Return _Icons
        End Get
        Set(ByVal value As List(Of String))
            _Icons = value
        End Set
    End Property
    Public Property CommandStyles() As List(Of Integer)
        Get
            Return _CommandStyles
        End Get
        Set(ByVal value As List(Of Integer))
            _CommandStyles = value
        End Set
    End Property


    Public Property AssName() As String
        Get
            Return _AssName
        End Get
        Set(ByVal value As String)
            _AssName = value
        End Set
    End Property

    Public Property VersionString() As String
        Get
            Return _VersionString
        End Get
        Set(ByVal value As String)
            _VersionString = value
        End Set
    End Property

    Public Property ToolSEVersion() As Integer
        Get
            Return _ToolSEVersion
        End Get
        Set(ByVal value As Integer)
            _ToolSEVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Setting True while Tool is set appends one entry per command to each list, so index i in
    ''' every list describes the tool's command i. Each True assignment appends again. A tool
    ''' reporting zero commands adds nothing, because the loop runs from 0 to -1.
    ''' </summary>
    Public Property Initalised() As Boolean
        Get
            Return _Initialized
        End Get
        Set(ByVal value As Boolean)
            _Initialized = value
            If value AndAlso _Tool IsNot Nothing Then
                ' The command index is passed to the tool as Short, so a count above
                ' Short.MaxValue overflows here.
                For index As Short = 0 To CType((_Tool.GetCommandCount - 1), Short)
                    _Groups.Add(_Tool.GetCommandGroup(index))
                    _Commands.Add(_Tool.GetCommandText(index))
                    _Descriptions.Add(_Tool.GetCommandDescription(index))
                    _Icons.Add(_Tool.GetCommandIconFile(index))
                    _CommandStyles.Add(_Tool.GetCommandStyle(index))
                Next
            End If
        End Set
    End Property
    Public Property Tool() As IPBUTool
        Get
            Return _Tool
        End Get
        Set(ByVal value As IPBUTool)
            _Tool = value
        End Set
    End Property

End Class
