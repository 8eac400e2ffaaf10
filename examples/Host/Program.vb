' Example host: does Solid Edge's part, using the Solid Edge stand-in (stubs/SolidEdge).
'   Host addin DRAWING      register the add-in, connect it, set up the Draft environment, run
'                           each button's command, disconnect; print what came back
'   Host unregister         unregister the add-in
'   Host refresh DRAWING    the fit table tool's "refresh table" command, as the add-in starts it
'   Host properties DRAWING the fit table tool's "table properties" dialog
Imports System.IO
Imports Microsoft.Win32
Imports SolidEdgeFramework
Imports VALRETIATool.VALRETIAToolInterfaces

Module Program
    ''' <summary>
    ''' Registry subkey under a type's CLSID key that marks it as a Solid Edge add-in; RunAddin
    ''' connects only a type whose key has this subkey and AutoConnect = 1.
    ''' </summary>
    Const ADDIN_CATEGORY As String = "Implemented Categories\{26B1D2D1-2B03-11d2-B589-080036E8B802}"

    ''' <summary>
    ''' Returns 2 when no mode is given or the mode is unknown, and 0 otherwise; every mode except
    ''' unregister takes the drawing file as the second argument.
    ''' </summary>
    Function Main(ByVal Args() As String) As Integer
        If Args.Length < 1 Then
            Console.WriteLine("usage: Host addin|unregister|refresh|properties [DRAWING]")
            Return 2
        End If
        Select Case Args(0)
            Case "addin" : RunAddin(Args(1))
            Case "unregister"
                ToolsAddin.PBUAddin.UnregisterFunction(GetType(ToolsAddin.PBUAddin))
                ' Prints True if the CLSID key of PBUAddin is still under HKEY_CLASSES_ROOT after
                ' unregistration.
                Console.WriteLine("Unregistered; CLSID key present: " & (Registry.ClassesRoot.OpenSubKey(ClsidKey(GetType(ToolsAddin.PBUAddin))) IsNot Nothing))
            Case "refresh", "properties" : RunTool(Args(0), Args(1))
            Case Else
                Console.WriteLine("unknown mode " & Args(0))
                Return 2
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Guid.ToString gives lower-case hex without braces, so the braces are added here; Windows
    ''' registry key names are case-insensitive, so this finds keys written in upper case too.
    ''' </summary>
    Function ClsidKey(ByVal T As Type) As String
        Return "CLSID\{" & T.GUID.ToString() & "}"
    End Function

    ''' <summary>
    ''' Recurses through all subkeys, indenting two spaces per level; the unnamed default value has
    ''' the name "" and is printed as "(default)".
    ''' </summary>
    Sub PrintKey(ByVal Key As RegistryKey, ByVal Indent As String)
        For Each Name In Key.GetValueNames
            Console.WriteLine(Indent & If(Name = "", "(default)", Name) & " = " & CStr(Key.GetValue(Name)))
        Next
        For Each SubName In Key.GetSubKeyNames
            Console.WriteLine(Indent & "[" & SubName & "]")
            PrintKey(Key.OpenSubKey(SubName), Indent & "  ")
        Next
    End Sub

    Sub RunAddin(ByVal Drawing As String)
        Console.WriteLine("== Registration (as regasm calls it)")
        ' Called directly with the type, as regasm does for the ComRegisterFunction method; it
        ' writes the keys that the loop below reads back.
        ToolsAddin.PBUAddin.RegisterFunction(GetType(ToolsAddin.PBUAddin))

        ' Solid Edge starts every registered add-in with AutoConnect that implements its category.
        Dim AddinObject As ISolidEdgeAddIn = Nothing
        Dim AddinGuid As String = ""
        ' Every type in the add-in assembly is checked. If more than one public type qualifies,
        ' the last one in GetTypes order is the one connected.
        For Each T As Type In GetType(ToolsAddin.PBUAddin).Assembly.GetTypes
            Dim Key As RegistryKey = Registry.ClassesRoot.OpenSubKey(ClsidKey(T))
            ' Non-public types are skipped even if a CLSID key exists for them.
            If Key Is Nothing OrElse Not T.IsPublic Then Continue For
            Console.WriteLine("HKEY_CLASSES_ROOT\" & ClsidKey(T))
            PrintKey(Key, "  ")
            ' AutoConnect defaults to 0 when the value is missing, so a type without it is printed
            ' but not started.
            If CInt(Key.GetValue("AutoConnect", 0)) = 1 AndAlso Key.OpenSubKey(ADDIN_CATEGORY) IsNot Nothing Then
                AddinObject = CType(Activator.CreateInstance(T), ISolidEdgeAddIn)
                ' The GUID, in braces and upper case, is what the AddIn instance below is created
                ' with.
                AddinGuid = "{" & T.GUID.ToString.ToUpper & "}"
            End If
        Next
        If AddinObject Is Nothing Then
            Console.WriteLine("No registered add-in with AutoConnect.")
            Return
        End If

        Dim App As New Application
        DrawingFile.Open(App, Drawing)
        Dim Log As String = LogFile()
        ' Remembers the log's current length so that PrintLog shows only what this run appends; 0
        ' when no log exists yet.
        Dim LogStart As Long = If(File.Exists(Log), New FileInfo(Log).Length, 0)

        Dim Instance As New AddIn(App, AddinGuid)
        Console.WriteLine("== Connection (Solid Edge " & App.Version & ")")
        ' The AddIn object goes in as the add-in instance; the add-in writes its GUI version,
        ' description, visibility and later its command info into it.
        AddinObject.OnConnection(App, SeConnectMode.seConnectAtStartup, Instance)
        Console.WriteLine("GuiVersion=" & Instance.GuiVersion & " Description=" & Instance.Description.Trim & " Visible=" & Instance.Visible)

        Console.WriteLine("== Environment " & DrawingFile.DraftEnvironment & " " & DrawingFile.DraftCatID)
        ' Nothing stands for the environment object; True marks the first connection to this
        ' environment.
        AddinObject.OnConnectToEnvironment(DrawingFile.DraftCatID, Nothing, True)
        For Each Info In Instance.Infos
            Console.WriteLine("SetAddInInfo " & Info.Key & " category " & Info.Value.CategoryName & ", " & Info.Value.CommandIDs.Length & " commands")
            For i As Integer = 0 To Info.Value.CommandIDs.Length - 1
                ' A command name can hold several parts separated by line feeds; they are printed
                ' on one line, joined by " | ".
                Console.WriteLine("  " & Info.Value.CommandIDs(i) & ": " & Info.Value.CommandNames(i).Replace(vbLf, " | "))
            Next
        Next
        Dim Events As AddInEvents = CType(Instance.AddInEvents, AddInEvents)
        Dim Buttons = App.Environments(DrawingFile.DraftEnvironment).CommandBars.Buttons
        Console.WriteLine(Buttons.Count & " buttons")
        ' For each button, this asks for its UI state first and then fires its command, as a click
        ' would do, so every command the add-in placed in Draft runs once.
        For Each Button In Buttons
            Console.WriteLine("  button " & Button.Id & " group " & Button.Category & " style " & Button.Style.ToString &
                              " icon " & Button.Face & " help " & Button.HelpFile & "#" & Button.HelpContextId)
            Console.WriteLine("    state " & Events.RaiseCommandUpdateUI(Button.Id))
            Events.RaiseCommand(Button.Id)
        Next

        Console.WriteLine("== Disconnection")
        ' The log is printed after disconnection so that the add-in's shutdown entries are
        ' included.
        AddinObject.OnDisconnection(SeDisconnectMode.seDisconnectAtShutdown)
        PrintLog(Log, LogStart)
    End Sub

    ''' <summary>The log file the add-in's embedded log4net configuration writes.</summary>
    Function LogFile() As String
        Return Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData), "PBU_SE_TOOLS.log")
    End Function

    Sub PrintLog(ByVal Log As String, ByVal Start As Long)
        Console.WriteLine("== Log " & Log)
        If Not File.Exists(Log) Then Return
        ' FileShare.ReadWrite lets the file be opened while the add-in's logger may still hold it
        ' open for writing; reading starts at the offset saved before connection.
        Using Reader As New StreamReader(New FileStream(Log, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Reader.BaseStream.Seek(Start, SeekOrigin.Begin)
            Console.Write(Reader.ReadToEnd)
        End Using
    End Sub

    ''' <summary>
    ''' Does the add-in's part for the fit table tool, behind the licence check that the add-in
    ''' makes: creates the tool's objects from Tools\LanreBex.dll, initialises the tool and starts
    ''' one command; then prints the table on the sheet and its attributes and saves the drawing.
    ''' </summary>
    Sub RunTool(ByVal Mode As String, ByVal Drawing As String)
        Dim App As New Application
        Dim Doc = DrawingFile.Open(App, Drawing)
        ' The culture follows the LanguageID that DrawingFile.Open took from the drawing.
        ' GetCultureInfo turns that number into a name such as "en-US".
        Dim Culture As String = Globalization.CultureInfo.GetCultureInfo(SolidEdgeInstallData.SEInstallData.LanguageID).Name
        Dim ToolAssembly = Reflection.Assembly.LoadFrom(Path.Combine(My.Application.Info.DirectoryPath, "Tools", "LanreBex.dll"))
        Dim Info = CType(Activator.CreateInstance(ToolAssembly.GetType("LanreBex.VALRETIAToolInfo")), IPBUToolInfo)
        Dim Tool = CType(Activator.CreateInstance(ToolAssembly.GetType("LanreBex.VALRETIATool")), IPBUTool)
        Info.SetLanguage(Culture)
        Console.WriteLine("Tool " & Info.GetToolShortName & ": " & Info.GetToolName & " - " & Info.GetToolDescription)
        Dim Initialised As Boolean = Tool.InitializeTool(Culture, App)
        Console.WriteLine("InitializeTool(" & Culture & ", Solid Edge " & App.Version & ") = " & Initialised &
                          ", command states " & Tool.GetUpdatedUICommand(0) & " " & Tool.GetUpdatedUICommand(1))
        ' Command 0 is "refresh table" and command 1 is "table properties"; the S suffix makes
        ' Short literals, as StartCommand takes a Short.
        Tool.StartCommand(If(Mode = "refresh", 0S, 1S), Doc)
        If Mode = "properties" Then
            ' The dialog is modeless: run the message loop until it is closed or hidden.
            Do While System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).Any(Function(f) f.Visible)
                System.Windows.Forms.Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
        End If
        ' The tool is terminated before the sheet is read, so the output shows what the command
        ' left on the drawing.
        Tool.TerminateTool()

        Dim Sheet = Doc.ActiveSheet
        Console.WriteLine("== Table on sheet " & Sheet.Name & ", layer Passmaß (mm: x y width height, text)")
        For Each Box As SolidEdgeFrameworkSupport.TextBox In Sheet.TextBoxes
            If Box.Layer = "Passmaß" Then
                ' Lengths are stored in metres and printed in millimetres, so X = 0.0125 prints as
                ' "  12.50" in the 7-wide column; line feeds in the text become " / ".
                Console.WriteLine(String.Format(Globalization.CultureInfo.InvariantCulture, "{0,7:0.00} {1,7:0.00} {2,6:0.00} {3,5:0.00}  {4}",
                                  Box.X * 1000, Box.Y * 1000, Box.Width * 1000, Box.Height * 1000, Box.Text.Replace(vbLf, " / ")))
            End If
        Next
        ' Covers the active sheet and its background sheet; a sheet without a background gives
        ' Nothing, which is skipped.
        For Each S In {Sheet, Sheet.Background}
            If S Is Nothing Then Continue For
            For Each ASet In S.AttributeSets.List
                For Each Attr In ASet.Values
                    Console.WriteLine("== Attribute " & ASet.Name & "." & Attr.Key & " on sheet " & S.Name & ":" & vbLf & CStr(Attr.Value))
                Next
            Next
        Next
        Console.WriteLine("== Status bar: " & App.StatusBar)
        ' Writes over the drawing file that was given, so each refresh or properties run changes
        ' that file.
        DrawingFile.Save(Doc, Drawing)
        Console.WriteLine("Saved " & Drawing)
    End Sub
End Module
