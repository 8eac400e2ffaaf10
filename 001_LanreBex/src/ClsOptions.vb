Friend Class ClsOptions

    ' ALL OPTIONS. PROVIDE HERE A VARIBLE DOR EVERY OBJECT-CLASS THAT HOLDS SETTINGS TO BE SAVED
    Friend Property Form1Attributes() As Form1Properties
    Friend Property TolTableAttributes() As TolTableProperties

#Region "Initialisation"
    Private Const MY_NAME As String = "ClsTab"

    Private Const CONFVAL_GLOBAL_CONFIG_FILE As String = "GlobalOptionsFile"
    Private Const GLOBAL_CONFIG_FILE_Name As String = "ClsTab_global.xml"
    Private Const PRIVATE_REG_SUB_PATH As String = "Software\VALRETIA\SE Tools\Version 106\Tools"
    Private Const PRIVATE_CONFIG_FILE_SUB_PATH As String = "VALRETIA\VALRETIA_Tools"
    Private Const PRIVATE_CONFIG_FILE_NAME As String = MY_NAME & ".xml"

    Private _UserProfile As AMS.Profile.Xml
    Private _GlobalProfile As AMS.Profile.Xml
    Private _OptionsList As SortedList(Of String, OptionEntry)

    ''' <summary> INIT OPTION MANAGMENT UPOON START OF PROGRAM
    ''' 
    ''' PROCEDURE: find global options file, using a standard search procedure
    ''' PROCEDURE: readout the private XML configuration file
    ''' Generate a global file if it was located in a readable local network directory
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        InitProfiles()

    End Sub

#Region "Init Me"
    ''' <summary> The main init procedure. Tries to find the last existing
    ''' option file VIA private settings. As last option it
    ''' sets the default global and user private options.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitProfiles()

        Dim ProgramData As String
        Dim GlobalPath As String
        Dim PrivateDir As IO.DirectoryInfo
        Dim newDir As IO.DirectoryInfo
        Dim tmpFileName As String
        Dim FInfo As IO.FileInfo
        Dim CreateGlobalOption As Boolean

        _OptionsList = New SortedList(Of String, OptionEntry)()

        ' open my options file ===================================================================================
        ' The API-Get function works NOT under windows VISTA and will not return the correct
        ' path to the common application data files. As a compatible simple solution, the api
        ' function is replaced by the standard .net Environment.GetFolderPath. 
        ' Because Registry calls are more troublesome with VISTA, XML Is Default

        ProgramData = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        GlobalPath = ProgramData

        _UserProfile = New AMS.Profile.Xml
        ' The full type name is compared. For an XML profile, the folder is created first so the
        ' file can be written there.
        If _UserProfile.GetType.ToString <> "AMS.Profile.Registry" Then
            PrivateDir = New IO.DirectoryInfo(ProgramData & "\" & PRIVATE_CONFIG_FILE_SUB_PATH)
            If Not PrivateDir.Exists Then PrivateDir.Create()
            _UserProfile.Name = ProgramData & "\" & PRIVATE_CONFIG_FILE_SUB_PATH & "\" & PRIVATE_CONFIG_FILE_NAME
        End If

        ' try to use the global configuration file (usually from the network drive)
        tmpFileName = ""

        ' test if the global file configuration is valid, if not, try to
        ' reset it to a locally writable global ptions file 
        CreateGlobalOption = False
        If tmpFileName <> "" Then
            FInfo = New IO.FileInfo(tmpFileName)
            If FInfo.Exists = False Then
                tmpFileName = ""
            Else
                GlobalPath = tmpFileName
            End If
        End If
        ' if no valid global option is set in the private configuration file
        ' THEN update the global name to local private
        ' THEN Set the directory to be Created
        If tmpFileName = "" Then
            ' Without a usable global file, the global file is placed in the same folder as the
            ' user file and its defaults are created.
            GlobalPath = ProgramData
            CreateGlobalOption = True
            newDir = New IO.DirectoryInfo(GlobalPath & "\" & PRIVATE_CONFIG_FILE_SUB_PATH)
            If Not newDir.Exists Then newDir.Create()
        End If

        ' generate a global option object and prepare the globstring for searching name heritage
        If GlobalPath <> "" Then
            ' The global profile stays Nothing only if GlobalPath is empty, and then InitOptions
            ' skips all global options.
            _GlobalProfile = New AMS.Profile.Xml(GlobalPath & "\" & PRIVATE_CONFIG_FILE_SUB_PATH & "\" & GLOBAL_CONFIG_FILE_Name)
        End If

        ' create the options 
        InitOptions(CreateGlobalOption)

    End Sub

#Region "GETTER / SETTER for Special Options"
    ''' <summary>
    ''' Profile type and location of the global options
    ''' </summary>
    Public ReadOnly Property GlobalOptionLocation() As String
        Get
            ' _GlobalProfile must be set, or this property throws.
            Dim ProfileType As String = _GlobalProfile.ToString
            ' The text after the last dot of the type name is kept. For example, "AMS.Profile.Xml"
            ' gives "Xml: " followed by the file name. Without a dot, LastIndexOf returns -1 and
            ' the whole name is kept.
            Return ProfileType.Substring(ProfileType.LastIndexOf(".") + 1) & ": " & _GlobalProfile.Name
        End Get
    End Property

    ''' <summary>
    ''' Profile type and location of the private options
    ''' </summary>
    Public ReadOnly Property UserOptionLocation() As String
        Get
            Dim ProfileType As String = _UserProfile.ToString
            ' Same format as the global location, for example "Xml: " followed by the user file
            ' name.
            Return ProfileType.Substring(ProfileType.LastIndexOf(".") + 1) & ": " & _UserProfile.Name
        End Get
    End Property
#End Region
#End Region
#End Region

#Region "2. Init ALL Options locally in memory"
    Private Sub InitOptions(ByVal GenerateGlobalOption As Boolean)
        ' The global profile is marked read-only only after its defaults have been created,
        ' because creating them needs write access.
        If _GlobalProfile IsNot Nothing Then
            InitAllGlobalOptions(GenerateGlobalOption)
            Me._GlobalProfile.ReadOnly = True
        End If
        If _UserProfile IsNot Nothing Then
            InitAllPrivateOptions()
        End If
    End Sub

    Private Sub InitAllGlobalOptions(ByVal ForceGenerate As Boolean)

        ' ADD YOUR GLOBAL OPTIONS /  COMPANY WIDE OPTIONS HERE:

    End Sub

    ''' <summary>
    ''' Each properties object is created fresh and read with CreateValue True, which writes missing
    ''' entries into the user file on the first start.
    ''' </summary>
    Private Sub InitAllPrivateOptions()

        Form1Attributes = New Form1Properties
        ReadOptionsByObjectProperties(Form1Attributes, OptionEntry.OptionScope.PrivateOption, True)
        TolTableAttributes = New TolTableProperties
        ReadOptionsByObjectProperties(TolTableAttributes, OptionEntry.OptionScope.PrivateOption, True)

    End Sub

    ''' <summary>
    ''' CreateValue is False, so nothing is written to the file while values are re-read.
    ''' </summary>
    Private Sub ReadMyUserChanges()

        ReadOptionsByObjectProperties(Form1Attributes, OptionEntry.OptionScope.PrivateOption, False)
        ReadOptionsByObjectProperties(TolTableAttributes, OptionEntry.OptionScope.PrivateOption, False)

    End Sub

    Private Sub SaveMyUserChanges()

        SaveOptionsByObjectProperties(Form1Attributes, OptionEntry.OptionScope.PrivateOption)
        SaveOptionsByObjectProperties(TolTableAttributes, OptionEntry.OptionScope.PrivateOption)

    End Sub

    Private Sub ReadOldRegistryOptions()
        'used to read and convert old reg options
        Debug.Print("no old options configured") 'dummy
    End Sub

#End Region


#Region "OPTION NAME MANAGPENT LIST"
    ''' <summary>
    ''' The controller list of all currently present options
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property OptionsList() As SortedList(Of String, OptionEntry)
        Get
            Return _OptionsList
        End Get
    End Property

#End Region

#Region "OPTION DATA ACCESS"
    ''' <summary>
    ''' Query an option by name
    ''' </summary>
    ''' <param name="Name"></param>
    ''' <remarks></remarks>
    Friend Function GetOption(ByVal Name As String) As Object
        If _OptionsList.ContainsKey(Name) Then
            Return _OptionsList.Item(Name).Value
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Sets the value of an option by name
    ''' </summary>
    ''' <param name="Name"></param>
    ''' <param name="Value"></param>
    ''' <remarks></remarks>
    Friend Sub SetOption(ByVal Name As String, ByVal Value As Object)
        If _OptionsList.ContainsKey(Name) Then
            ' The new value must have exactly the same runtime type as the current one, compared
            ' by full type name. A mismatch raises error 5, and unknown names are ignored.
            If _OptionsList.Item(Name).Value.GetType.ToString = Value.GetType.ToString Then
                _OptionsList.Item(Name).Value = Value
                _OptionsList.Item(Name).IsDefault = False
            Else
                Err.Raise(5)
            End If
        End If
    End Sub

#Region "OBJECT / PROPERTY PROVIDER"
    ''' <summary> Read Settings
    ''' Loop trough the properties of an object and read in the stored setting.
    ''' </summary>
    ''' <param name="Opt"></param>
    ''' <param name="Scope"></param>
    ''' <param name="CreateValue"></param>
    '''   <remarks>
    ''' This accesses the profile directly and not the sortedlist masterindex
    ''' Provides option entries formattet like: Button1\Visible = True
    ''' </remarks>
    Friend Sub ReadOptionsByObjectProperties(ByVal Opt As Object, ByVal Scope As OptionEntry.OptionScope, ByVal CreateValue As Boolean)

        Dim t As Type = Opt.GetType
        Dim CurrentSectionName As String = ""

        For Each PropInfo As System.ComponentModel.PropertyDescriptor In System.ComponentModel.TypeDescriptor.GetProperties(Opt)

            ' Only browsable properties are read or stored; all others keep their in-memory value.
            If Not PropInfo.IsBrowsable Then
            Else
                ' Category becomes the section name and DisplayName becomes the entry name. Two
                ' properties with the same category and display name share one entry.
                CurrentSectionName = PropInfo.Category

                ' check for defaults
                Dim DefaultValueAttribute As System.ComponentModel.DefaultValueAttribute = _
                   CType(PropInfo.Attributes(GetType(System.ComponentModel.DefaultValueAttribute)), System.ComponentModel.DefaultValueAttribute)
                ' The DefaultValue attribute is applied before reading, so it wins over the
                ' object's constructor value. A stored entry then overrides both. This also means
                ' a re-read replaces unsaved in-memory changes.
                If Not DefaultValueAttribute Is Nothing Then
                    PropInfo.SetValue(Opt, DefaultValueAttribute.Value)
                End If

                ' A list is stored as Entry0, Entry1, ..., so its first item tells whether it is there.
                Dim StoredEntry As String = PropInfo.DisplayName & If(PropInfo.PropertyType.Name.StartsWith("List"), "0", "")
                ' set and initialise
                Select Case Scope
                    Case OptionEntry.OptionScope.GlobalOption
                        ' The entry is written only when it is missing, so values already in the
                        ' file are never overwritten on start.
                        If CreateValue AndAlso Not Me._GlobalProfile.HasEntry(CurrentSectionName, StoredEntry) Then
                            SetProfileValueByType(_GlobalProfile, CurrentSectionName, PropInfo.DisplayName, PropInfo.GetValue(Opt))
                        End If
                        ' The current value, either the attribute default or the existing value,
                        ' is passed as the default. Its runtime type decides how the entry is
                        ' parsed, and it is returned when the entry is missing. A property whose
                        ' value is Nothing reads back as Nothing.
                        PropInfo.SetValue(Opt, GetProfileValueByType(_GlobalProfile, CurrentSectionName, PropInfo.DisplayName, PropInfo.GetValue(Opt)))
                    Case OptionEntry.OptionScope.PrivateOption
                        If CreateValue AndAlso Not Me._UserProfile.HasEntry(CurrentSectionName, StoredEntry) Then
                            SetProfileValueByType(_UserProfile, CurrentSectionName, PropInfo.DisplayName, PropInfo.GetValue(Opt))
                        End If
                        PropInfo.SetValue(Opt, GetProfileValueByType(_UserProfile, CurrentSectionName, PropInfo.DisplayName, PropInfo.GetValue(Opt)))
                End Select
            End If

        Next

    End Sub

    ''' <summary> Saving option properties
    ''' </summary>
    ''' <param name="Opt"></param>
    ''' <param name="Scope"></param>
    ''' <remarks></remarks>
    Friend Sub SaveOptionsByObjectProperties(ByVal Opt As Object, ByVal Scope As OptionEntry.OptionScope)

        Dim t As Type = Opt.GetType
        Dim CurrentSectionName As String = ""

        For Each PropInfo As System.ComponentModel.PropertyDescriptor In System.ComponentModel.TypeDescriptor.GetProperties(Opt)
            If Not PropInfo.IsBrowsable Then
            Else
                CurrentSectionName = PropInfo.Category
                Select Case Scope
                    Case OptionEntry.OptionScope.GlobalOption
                        SetProfileValueByType(Me._GlobalProfile, CurrentSectionName, PropInfo.DisplayName, PropInfo.GetValue(Opt))
                    Case OptionEntry.OptionScope.PrivateOption
                        SetProfileValueByType(Me._UserProfile, CurrentSectionName, PropInfo.DisplayName, PropInfo.GetValue(Opt))
                End Select
            End If
        Next


    End Sub

#End Region

    ''' <summary>
    ''' Sets the default value for an option back
    ''' </summary>
    ''' <param name="Name"></param>
    ''' <remarks></remarks>
    Friend Sub SetDefaultOption(ByVal Name As String)
        If _OptionsList.ContainsKey(Name) Then
            ' This resets only the in-memory value; the file changes only when the user changes
            ' are saved.
            _OptionsList.Item(Name).Value = _OptionsList.Item(Name).DefaultValue
        End If
    End Sub

    ''' <summary>
    ''' Called from the UI to masterread all private values
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ReadUserChanges()
        ReadMyUserChanges()
    End Sub

    ''' <summary>
    ''' Called from the UI_ set hook to master save all private values
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub SaveUserChanges()
        ' Only private entries that were changed from their default are written. After that, every
        ' browsable property of both property objects is written.
        For Each nextOption As OptionEntry In _OptionsList.Values
            If nextOption.Scope = OptionEntry.OptionScope.PrivateOption AndAlso nextOption.IsDefault = False Then
                SetProfileValueByType(Me._UserProfile, nextOption.SectionName, nextOption.EntryName, nextOption.Value)
            End If
        Next

        SaveMyUserChanges()
    End Sub
#End Region

#Region "HELPER SHORTCUTS AND ABBREVIATIONS"
    ''' <summary>
    ''' shortcuts for options are added via this function.
    ''' </summary>
    ''' <param name="Scope"></param>
    ''' <param name="OptionName"></param>
    ''' <param name="DefaultVal"></param>
    ''' <remarks></remarks>
    Private Sub AddOptionEntry(ByVal Scope As ClsOptions.OptionEntry.OptionScope, ByVal OptionName As String, ByVal DefaultVal As Object)
        ' CreateValue is False, so the entry is read but no default is written to the file.
        AddOptionEntryX(Scope, OptionName, DefaultVal, False)
    End Sub

    ''' <summary>
    ''' manages the default entries in the xml configuration file. 
    ''' It should be verified, that CreateValues should only be set to true
    ''' ones. Later calls would then overwrite individualisation.
    ''' </summary>
    ''' <param name="Scope"></param>
    ''' <param name="OptionName"></param>
    ''' <param name="DefaultVal"></param>
    ''' <param name="CreateValue"></param>
    ''' <remarks></remarks>
    Private Sub AddOptionEntryX(ByVal Scope As ClsOptions.OptionEntry.OptionScope, ByVal OptionName As String, ByVal DefaultVal As Object, ByVal CreateValue As Boolean)

        ' Assuming Names always have the format: SECTION\ENTRY
        Dim ArrayName() As String = OptionName.Split(CType("\", Char()))

        ' The section name is the first array element....
        If CreateValue Then
            Select Case Scope
                Case OptionEntry.OptionScope.GlobalOption ' Like PBUTDIM_filling\enable = true (or 0)
                    If Not Me._GlobalProfile.HasEntry(ArrayName(0), ArrayName(1)) Then
                        SetProfileValueByType(Me._GlobalProfile, ArrayName(0), ArrayName(1), DefaultVal)
                    End If
                Case OptionEntry.OptionScope.PrivateOption
                    If Not Me._UserProfile.HasEntry(ArrayName(0), ArrayName(1)) Then
                        SetProfileValueByType(Me._UserProfile, ArrayName(0), ArrayName(1), DefaultVal)
                    End If
            End Select
        End If

        ' Create a new option object from the profile object and add it to my options list
        Dim NewOption As OptionEntry = New OptionEntry(OptionName)
        Select Case Scope
            Case OptionEntry.OptionScope.GlobalOption
                NewOption.Value = GetProfileValueByType(_GlobalProfile, ArrayName(0), ArrayName(1), DefaultVal)
                NewOption.DefaultValue = DefaultVal
            Case OptionEntry.OptionScope.PrivateOption
                NewOption.Value = GetProfileValueByType(_UserProfile, ArrayName(0), ArrayName(1), DefaultVal)
                NewOption.DefaultValue = DefaultVal
        End Select
        NewOption.Scope = Scope
        NewOption.SectionName = ArrayName(0)
        NewOption.EntryName = ArrayName(1)
        Try
            ' IsDefault compares the text forms of the two values. If the read value is Nothing,
            ' the exception is swallowed and IsDefault stays False.
            NewOption.IsDefault = NewOption.Value.ToString = DefaultVal.ToString
        Catch ex As Exception : End Try

        ' SortedList.Add throws on a duplicate name, so each option may be registered only once.
        _OptionsList.Add(OptionName, NewOption)
    End Sub

    ''' <summary> A collection of read / write options that are stored according to the type.
    ''' Certain classes are treated special: strings, DateTime and String Lists 
    ''' are treated with extra options.
    ''' General classes are generalised by using the serialising option  of the.net
    ''' OutLook classes are serialized and stored in XML type coding.
    ''' </summary>
    ''' <param name="TheProfile">XML or INI pointer that is read/written</param>
    ''' <param name="ProfileSect">Section name</param>
    ''' <param name="ProfileEntry">Section Entry name</param>
    ''' <param name="DefaultValue"></param>
    ''' <returns>read back value or "nothing" if something went wrong. Not materialised dates return min date</returns>
    ''' <remarks></remarks>
    Private Function GetProfileValueByType(ByVal TheProfile As AMS.Profile.Profile, ByVal ProfileSect As String, ByVal ProfileEntry As String, ByVal DefaultValue As Object) As Object

        ' The runtime type of DefaultValue selects the read format, so a Nothing default returns
        ' Nothing without touching the profile.
        If DefaultValue Is Nothing Then
            Return Nothing
        End If

        ' The NULL casting pattern helps to "erase" the dirty values stored in the Objects
        Dim MyRetObject As Object = Nothing
        Dim t As Type = DefaultValue.GetType

        ' ONLY LOW DETAIL: make sure that your profile is loaded BEFORE calling me here. SO NOT TO LOAD THEM AGAIN AND AGAIN ON CALL

        If t.IsPrimitive Then
            ' BASIC TYPE READ/WRITE
            Select Case t.Name
                ' Integer, Byte and Boolean values go to the profile unchanged. Any error returns
                ' Nothing. Primitives not listed here, such as Int64 or Char, raise error 5.
                Case "Int32", "Int16", "Byte", "UInt16", "UInt32", "Decimal", "Boolean"
                    Try
                        MyRetObject = TheProfile.GetValue(ProfileSect, ProfileEntry, DefaultValue)

                    Catch ex As Exception

                    End Try
                Case "Double", "Single"

                    ' make sure to have a consitant data format. Reading must read same data format
                    Dim TempCulture As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
                    ' The entry is parsed with the invariant culture to match the writer, so "1.5"
                    ' reads the same under any user locale. The result has the type of the
                    ' default, Double or Single. A failed parse returns Nothing.
                    Dim TempString As Object = TheProfile.GetValue(ProfileSect, ProfileEntry)
                    If TempString Is Nothing Then
                        MyRetObject = DefaultValue ' return empty entries for non existing values
                    Else
                        Dim DblValue As Double = 0.0
                        If Double.TryParse(TempString.ToString, Globalization.NumberStyles.Number, TempCulture, DblValue) Then
                            MyRetObject = Convert.ChangeType(DblValue, t)
                        End If
                    End If
                Case Else
                    Err.Raise(5, , "Value Type not supported: " & DefaultValue.GetType.ToString)
            End Select

            '' ****************** '' 
            '' POWER USER ZONE :   '' 
            '' ****************** '' 
        ElseIf t.IsEnum Then

            ' ++ READ ENUMS: as integers

            ' NOTE: WHEN READING BACK FROM VALUES, IT ONLY RETURN THE ACTUAL ENUM.VALUE
            ' --> you must convert them back with CTYPE to the actual oBject type
            ' If you do not do that, the property grid knows no option
            ' tp find a value as option name

            Dim myenum As Integer = Nothing ' The actual return type MUST be an integer
            Try
                ' The stored integer is converted back into the enum type of the default. For
                ' example, 2 becomes the member whose value is 2. A read or conversion error
                ' returns Nothing.
                myenum = TheProfile.GetValue(ProfileSect, ProfileEntry, myenum)
                MyRetObject = [Enum].ToObject(DefaultValue.GetType, myenum)

            Catch ex As Exception
            End Try

        Else

            Select Case t.Name

                Case "String"
                    ' ELSE: READING STRINGS OR LISTS, checks as being sperial format:
                    ' try to read back the given string for THIS OBJECT:
                    MyRetObject = TheProfile.GetValue(ProfileSect, ProfileEntry, DefaultValue)

                Case "DateTime"
                    ' make sure to have a consitant data format. Reading must read same data format
                    Dim TempCulture As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
                    Dim TempString As Object = TheProfile.GetValue(ProfileSect, ProfileEntry)
                    ' A missing entry returns the default; a text that fails to parse returns
                    ' Nothing.
                    If TempString Is Nothing Then
                        MyRetObject = DefaultValue ' return empty entries for non existing values
                    Else
                        Dim DateTimeValue As New DateTime(599266080000000000)
                        If DateTime.TryParse(TempString.ToString, TempCulture, Globalization.DateTimeStyles.None, DateTimeValue) Then
                            MyRetObject = DateTimeValue
                        End If
                    End If

                Case Else
                    ' Lists are recognised by type name only: any type whose name starts with
                    ' "List" (such as List`1) is read as indexed entries named Entry0, Entry1 and
                    ' so on. Reading starts at index 0, or at 1 if 0 is missing, and stops at the
                    ' first gap. For example, Paths0, Paths1 and Paths2 give three items, but
                    ' Paths0 and Paths2 give only one.
                    If t.Name.StartsWith("List") Then

                        Dim MyCount As Integer = -1
                        If DefaultValue IsNot Nothing Then
                            Dim ListType As System.Type
                            Dim MyRetDefValue As Object

                            ' scan indexed entries
                            If TheProfile.HasEntry(ProfileSect, ProfileEntry & "0") Then
                                MyCount = 0
                            ElseIf TheProfile.HasEntry(ProfileSect, ProfileEntry & "1") Then
                                MyCount = 1
                            End If

                            ' recreate if found
                            If MyCount >= 0 Then
                                MyRetObject = Activator.CreateInstance(DefaultValue.GetType)

                                ' get embraced types for list: We need only ONE item for type recognition in the recursive function call
                                ListType = MyRetObject.GetType.GetGenericArguments()(0)
                                If ListType.Name = "String" Then
                                    ' special treatment due to creation of String
                                    MyRetDefValue = ""
                                Else
                                    MyRetDefValue = Activator.CreateInstance(ListType)
                                End If

                                While TheProfile.HasEntry(ProfileSect, ProfileEntry & MyCount.ToString)
                                    ' Each item is read using the previous item as its type
                                    ' template, so all items must share the element type. The
                                    ' first template is "" for strings, because String has no
                                    ' parameterless constructor, or else a new instance of the
                                    ' element type.
                                    MyRetDefValue = GetProfileValueByType(TheProfile, ProfileSect, ProfileEntry & MyCount.ToString, MyRetDefValue)
                                    MyCount = MyCount + 1
                                    ' Add is called late-bound on an Object, so this file must be
                                    ' compiled with Option Strict Off.
                                    MyRetObject.Add(MyRetDefValue)
                                End While

                            Else
                                ' If neither index 0 nor index 1 exists, the default list instance
                                ' itself is returned, not a copy.
                                MyRetObject = DefaultValue
                            End If
                        End If

                    ElseIf t.IsSerializable And TheProfile.GetType.ToString <> "AMS.Profile.Ini" Then
                        ' MAKE INI COMPATIBLE: this serializing does not work that way on the old AMS INI
                        ' but NOTE THAT TATS ONLY AN ISSUE OF BACKWARDS COMPATIBILITY FOR CONVERIING TO .NET
                        Dim TmpReturn As Object = TheProfile.GetValue(ProfileSect, ProfileEntry)
                        Dim mySerializer As New System.Xml.Serialization.XmlSerializer(DefaultValue.GetType)
                        Dim myTextReader As IO.StringReader = Nothing
                        ' A missing entry returns Nothing, and in Visual Basic Nothing = "" is
                        ' True, so the default is used.
                        If TmpReturn = "" Then
                            MyRetObject = DefaultValue
                        Else
                            Try
                                myTextReader = New IO.StringReader(CType(TmpReturn, String))
                                MyRetObject = mySerializer.Deserialize(myTextReader)
                            Catch ex As Exception
                                If Not myTextReader Is Nothing Then myTextReader.Close()
                                ' Deserialisation errors are turned into error 5, and the stored
                                ' text is appended to the message.
                                Err.Raise(5, , "Value has wrong serialization: " & TmpReturn)
                            End Try
                        End If

                    Else
                        Err.Raise(5, , "Value Type not supported: " & DefaultValue.GetType.ToString)
                    End If

            End Select
        End If

        Return MyRetObject

    End Function

    ''' <summary> The  Counterpart to the LogProfileValueByType by storing BY TYPE
    ''' </summary>
    ''' <param name="TheProfile"></param>
    ''' <param name="ProfileSect"></param>
    ''' <param name="ProfileEntry"></param>
    ''' <param name="Value"></param>
    ''' <remarks></remarks>
    Private Sub SetProfileValueByType(ByVal TheProfile As AMS.Profile.Profile, ByVal ProfileSect As String, ByVal ProfileEntry As String, ByVal Value As Object)

        ' Nothing values are skipped, so an existing entry is kept rather than cleared.
        If Value Is Nothing Then
            Return
        End If
        Dim t As Type = Value.GetType

        If t.IsPrimitive Then

            '' ****************** '' 
            '' STANDARD EXPRESSIONS
            '' ****************** '' 

            Select Case t.Name
                ' assamble basic type WRITE if not string or date time
                Case "Int32", "Int16", "Byte", "UInt16", "UInt32", "Boolean"
                    TheProfile.SetValue(ProfileSect, ProfileEntry, Value)

                Case "Double", "Single"

                    ' This has a wicked behavior according to local language settings. So we force reading the numbers in a basic format
                    Dim TmpString As String = ""
                    Dim TempCulture As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
                    ' Written with the invariant culture: dot as decimal separator and no group
                    ' separators. For example, 1234.5 is stored as "1234.5".
                    TmpString = String.Format(TempCulture, "{0:G}", Value)
                    TheProfile.SetValue(ProfileSect, ProfileEntry, TmpString)

                Case Else
                    Err.Raise(5, , "Value Type not supported: " & Value.GetType.ToString)

            End Select

            '' ****************** '' 
            '' POWER USER ZONE :   '' 
            '' ****************** '' 
        ElseIf t.IsEnum Then

            ' Enums are stored as their underlying integer value, not as the member name.
            ' store enums as integer numbers
            TheProfile.SetValue(ProfileSect, ProfileEntry, CInt(Value))

        Else

            '' ********************************** '' 
            '' UNPRIMITVE TYPES AND SPECIAL STRINGS 
            '' ********************************** '' 

            Select Case t.Name

                Case "String"
                    TheProfile.SetValue(ProfileSect, ProfileEntry, Value)

                Case "DateTime"
                    ' This has a wicked behavior according to local language settings. So we force reading the numbers in a basic format
                    Dim TmpString As String = ""
                    Dim TempCulture As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
                    ' The invariant "G" pattern is month/day/year with 24-hour time to the second,
                    ' so fractions of a second are not stored. The reader parses with the same
                    ' culture.
                    TmpString = String.Format(TempCulture, "{0:G}", Value)
                    TheProfile.SetValue(ProfileSect, ProfileEntry, TmpString)

                Case Else

                    ' PLAIN OUT DATA: LISTS AND COMPLEX NOT SERIALIZABLE CLASSES

                    If t.Name.StartsWith("List") Then

                        ' List items are written as Entry0, Entry1, ... starting at index 0, each
                        ' one stored by its own runtime type.
                        Dim MyCount As Integer = 0
                        If Value IsNot Nothing Then

                            For Each Entry As Object In CType(Value, IEnumerable)
                                ' I have no clue how to TYPIFY the entries from IEnumerable into the type of the list.
                                SetProfileValueByType(TheProfile, ProfileSect, ProfileEntry & MyCount.ToString, Entry)
                                MyCount = MyCount + 1
                            Next
                        End If
                        ' Items left from a longer list saved before are removed, so they are not
                        ' read back.
                        While TheProfile.HasEntry(ProfileSect, ProfileEntry & MyCount.ToString)
                            TheProfile.RemoveEntry(ProfileSect, ProfileEntry & MyCount.ToString)
                            MyCount = MyCount + 1
                        End While

                    ElseIf t.IsSerializable And TheProfile.GetType.ToString <> "AMS.Profile.Ini" Then

                        ' XML COMPATIBLE: this serializing does not work on AMS.Profile.INI backwards compatibly
                        ' but NOTE THAT TATS ONLY AN ISSUE OF BACKWARDS COMPATIBILITY FOR CONVERIING TO .NET
                        Dim mySerializer As New System.Xml.Serialization.XmlSerializer(Value.GetType)
                        Dim myTextWriter As New IO.StringWriter
                        mySerializer.Serialize(myTextWriter, Value)
                        ' The StringWriter text is still available through ToString after Close.
                        myTextWriter.Close()
                        TheProfile.SetValue(ProfileSect, ProfileEntry, myTextWriter.ToString)
                    Else
                        Err.Raise(5, , "Value Type not supported: " & t.ToString)

                    End If
            End Select
        End If
    End Sub

#End Region

#Region "HELPER SUBCLASS for store the options"

    Friend Class OptionEntry

        Public Sub New(ByVal Name As String)

        End Sub

        Friend SectionName As String
        Friend EntryName As String
        Friend Value As Object
        Friend DefaultValue As Object
        Friend IsDefault As Boolean = False
        ''' <summary>
        ''' New entries are private unless the caller sets the scope.
        ''' </summary>
        Friend Scope As OptionScope = OptionScope.PrivateOption

        Friend Enum OptionScope
            PrivateOption = 0
            GlobalOption = 1
        End Enum
    End Class
#End Region

End Class
