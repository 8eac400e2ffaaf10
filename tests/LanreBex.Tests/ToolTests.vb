Imports System.Globalization
Imports System.IO
Imports SolidEdgeFramework
Imports SolidEdgeDraft
Imports SolidEdgeFrameworkSupport
Imports Pos = LanreBex.TolTableProperties.TablePosition

' The tool keeps the drawing in module fields and the options in one profile file: no parallel runs.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Invariant culture, and the user's profile that ClsOptions writes to
''' ApplicationData\VALRETIA\VALRETIA_Tools\ClsTab.xml moved to a temp folder (Mono takes
''' ApplicationData from XDG_CONFIG_HOME), so the real ~/.config is never touched.
''' </summary>
Public MustInherit Class TestBase
    Protected Shared ReadOnly Profile As String = Path.Combine(Path.GetTempPath, "LanreBexTests", "VALRETIA", "VALRETIA_Tools", "ClsTab.xml")

    Protected Sub New()
        System.Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath, "LanreBexTests"))
        Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        If File.Exists(Profile) Then File.Delete(Profile)
    End Sub

    ''' <summary>Opens a drawing file, or drawing XML text, in a new stand-in application.</summary>
    Protected Shared Function Open(ByVal Drawing As String) As DraftDocument
        If Not Drawing.Contains("<") Then Return DrawingFile.Open(New Application, Drawing)
        Dim F As String = Path.GetTempFileName
        File.WriteAllText(F, Drawing)
        Try
            Return DrawingFile.Open(New Application, F)
        Finally
            File.Delete(F)
        End Try
    End Function

    ''' <summary>Initialises the tool as the add-in does and runs "refresh table".</summary>
    Protected Shared Function Refresh(ByVal Doc As DraftDocument, Optional ByVal Culture As String = "de-DE") As VALRETIATool
        Dim Tool As New VALRETIATool
        Assert.True(Tool.InitializeTool(Culture, Doc.Application))
        Tool.StartCommand(0, Doc)
        Return Tool
    End Function

    Protected Shared Function Table(ByVal Doc As DraftDocument) As List(Of TextBox)
        Return Doc.ActiveSheet.TextBoxes.All.FindAll(Function(b) b.Layer = "Passmaß")
    End Function

    Protected Shared Function Texts(ByVal Doc As DraftDocument) As String
        Return String.Join(",", Table(Doc).Select(Function(b) b.Text.Replace(vbLf, "/")))
    End Function
End Class

Public Class ToolTests
    Inherits TestBase

    ''' <summary>Runs Action while closing every message box it shows; returns how many there were.</summary>
    Private Shared Function CloseDialogs(ByVal Action As Action) As Integer
        Dim Count As Integer
        Dim T As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               For Each F In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).Where(Function(x) x.GetType.Name = "MessageBoxForm").ToList
                                   Count += 1
                                   F.Close()
                               Next
                           End Sub
        T.Start()
        Action()
        T.Stop()
        Return Count
    End Function

    <Fact>
    Public Sub T1ToolInfoAndLanguage()
        Dim Info As New VALRETIAToolInfo
        Assert.Equal("ClsTab 4 {E09F1CA6-8902-413e-A2F4-EEC3C46D4392} 106",
                     String.Join(" ", Info.GetToolShortName, Info.GetToolIndex, Info.GetToolKey, Info.GetToolSEVersion))
        Assert.Equal("de-DE", Info.GetLanguage)
        Assert.Equal("Passmaßtabelle", Info.GetToolName)
        Info.SetLanguage("en-US")
        Assert.Equal("en-US", Info.GetLanguage)
        Assert.Equal("Fit table - Creates a table of the fits on the drawing", Info.GetToolName & " - " & Info.GetToolDescription)

        ' An unknown culture shows the file error, then falls back to de-DE.
        Info = New VALRETIAToolInfo
        Assert.Equal(1, CloseDialogs(Sub() Info.SetLanguage("xx-XX")))
        Assert.Equal("de-DE", Info.GetLanguage)
        Assert.Equal("Erzeugt eine Tabelle der Passungen auf der Zeichnung", Info.GetToolDescription)
    End Sub

    <Fact>
    Public Sub T2InitialiseAndTerminate()
        Dim Doc As DraftDocument = Open("Drawing1.xml")
        Dim App As Application = Doc.Application
        Dim Tool As New VALRETIATool
        Dim Cmd = Function(i As Short) String.Join("|", Tool.GetCommandText(i), Tool.GetCommandDescription(i),
                                                   Tool.GetCommandGroup(i), Tool.GetCommandIconFile(i), Tool.GetCommandStyle(i))
        Assert.True(Tool.InitializeTool("en-US", App))
        Assert.Equal(60000, App.OLEServerBusyTimeout)
        Assert.Equal(2, Tool.GetCommandCount)
        Assert.Equal("Fit table|Create or update the fit table on the active sheet|Fit table:1:1|ClsTab_Refresh.png|0", Cmd(0))
        Assert.Equal("Fit table settings|Edit the fit table settings|Fit table:1:2|ClsTab_Properties.png|0", Cmd(1))
        Assert.Equal({0, 1}, Tool.GetEnvironmentCommands(DrawingFile.DraftCatID.ToUpper))
        Assert.Null(Tool.GetEnvironmentCommands("{00000000-0000-0000-0000-000000000000}"))
        Assert.Equal(1, Tool.GetUpdatedUICommand(0))
        App.ActiveDocument = Nothing
        Assert.Equal(0, Tool.GetUpdatedUICommand(1))

        ' Terminate writes the user options back to the profile.
        File.Delete(Profile)
        Assert.True(Tool.TerminateTool())
        Assert.Contains("<entry name=""SelectPos"">2</entry>", File.ReadAllText(Profile))
        Assert.Equal(0, Tool.GetCommandCount)

        ' Unknown culture: de-DE without a message. Another major version: commands locked.
        App.ActiveDocument = Doc
        App.Version = "105.0.3"
        Tool = New VALRETIATool
        Assert.False(Tool.InitializeTool("xx-XX", App))
        Assert.Equal("Passmaßtabelle Einstellungen", Tool.GetCommandText(1))
        Assert.Equal(0, Tool.GetUpdatedUICommand(0))
        Tool.StartCommand(0, Doc)
        Assert.Empty(Table(Doc))
    End Sub

    <Fact>
    Public Sub T3RefreshDrawsTableFromSheetBackgroundOrUserDefaults()
        ' First use: user defaults (columns widened to the headers), saved on the sheet.
        Dim Doc As DraftDocument = Open("Drawing1.xml")
        Doc.UnitsOfMeasure.Item(1).Units = DistanceUnitConstants.igInches
        Dim Tool As VALRETIATool = Refresh(Doc)
        Assert.Equal("Passmaß,Abmaße,Ø25 g6,-0.007/-0.020,Ø25 H7,+0.021/  0.000,30.00 ,+0.020/-0.020,40 H7,+0.025/  0.000," &
                     "40 k6,+0.018/+0.002,60 ,+0.100/-0.050,45° ,+0.500/-0.500", Texts(Doc))
        Dim First As TextBox = Table(Doc)(0)
        Assert.Equal({0.005, 0.297 - 0.005 - 0.00573, 0.0189}, {First.X, First.Y, First.Width}, New Tolerance)
        Dim Sheet As Sheet = Doc.ActiveSheet
        Assert.Equal("Default", Sheet.Layers.ActiveLayer.Name)
        Assert.Equal("Passmaß False", Sheet.Layers.Item(2).Name & " " & Sheet.Layers.Item(2).Locatable)
        Assert.Equal(DistanceUnitConstants.igInches, CType(Doc.UnitsOfMeasure.Item(1).Units, DistanceUnitConstants))
        Dim Saved As TolTableProperties = TolTableProperties.ReadPasTabAttributes(Sheet)
        Assert.Equal(0.0189, Saved.BreiteMass, 6)

        ' Attributes on the sheet: form, corner and filter; the old table is replaced.
        Saved.SelectPos = Pos.BottomRight
        Saved.TabellenForm = TolTableProperties.TableForm.UpperLower
        Saved.Filter = TolTableProperties.DimFilterConstants.OnlyClasses
        Saved.SavePasTabAttributes(Sheet)
        Tool.StartCommand(0, Doc)
        Assert.Equal("40 k6,40.018,40.002,40 H7,40.025,40.000,Ø25 H7,25.021,25.000,Ø25 g6,24.993,24.980,Passmaß,Höchstmaß,Mindestmaß", Texts(Doc))
        Dim Last As TextBox = Table(Doc)(2)
        Assert.Equal({0.415, 0.005}, {Last.X + Last.Width, Last.Y}, New Tolerance)

        ' Attributes on the background only: used, nothing saved on the sheet.
        Doc = Open("Drawing1.xml")
        Dim P As New TolTableProperties With {.TabellenForm = TolTableProperties.TableForm.Limits, .Filter = TolTableProperties.DimFilterConstants.OnlyTolerances}
        P.SavePasTabAttributes(Doc.ActiveSheet.Background)
        Refresh(Doc, "en-US")
        Assert.Equal("Fit,Limits,30.00 ,30.020/29.980,60 ,60.100/59.950,45° ,45.500°/44.500°", Texts(Doc))
        Assert.Empty(Doc.ActiveSheet.AttributeSets.List)

        ' Neither: the user's saved defaults.
        Dim Options As New ClsOptions
        Options.TolTableAttributes.TabellenForm = TolTableProperties.TableForm.TolerancesLimits
        Options.TolTableAttributes.SortAscending = False
        Options.SaveUserChanges()
        Doc = Open("Drawing1.xml")
        Refresh(Doc)
        Assert.StartsWith("Passmaß,Abmaße,Grenzmaße,45° ,+0.500/-0.500,45.500°/44.500°,60 ,", Texts(Doc))
    End Sub

    Private Const Frame As String = "
<Drawing version='106.0.3'>
  <Sheet name='S' background='B' backgroundVisible='true'>
    <Dimension value='0.025' type='1' display='3' fit='true' symbol='H7' texts='25' />
  </Sheet>
  <Sheet name='B' section='Background'>
    <Line x1='0.02' y1='0.01' x2='0.41' y2='0.01' /><Line x1='0.41' y1='0.01' x2='0.41' y2='0.287' />
    <Line x1='0.41' y1='0.287' x2='0.02' y2='0.287' /><Line x1='0.02' y1='0.287' x2='0.02' y2='0.01' />
    <Block name='Title'><Line x1='0.23' y1='0.01' x2='0.41' y2='0.065' /></Block>
    <TextBox x='0.05' y='0.01' width='0.01' height='0.01' text='x' />
  </Sheet>
</Drawing>"

    ''' <summary>
    ''' Auto-align: the corner of the frame found on the background, moved sideways past the
    ''' background's blocks and text boxes (GetStartPosition); the sheet corner without a frame.
    ''' </summary>
    <Fact>
    Public Sub T3AutoAlignDocksInFrameBesideObstacles()
        Dim Draw = Function(P As TolTableProperties, Xml As String)
                       Dim Doc As DraftDocument = Open(Xml)
                       P.AutoAlign = True
                       P.SavePasTabAttributes(Doc.ActiveSheet)
                       Refresh(Doc)
                       Dim B = Table(Doc)
                       Return New Double() {B.Min(Function(x) x.X), B.Min(Function(x) x.Y), B.Max(Function(x) x.X + x.Width), B.Max(Function(x) x.Y)}
                   End Function
        Dim T As New Tolerance
        ' Right corners: left of the title block; too wide to pass it: stays in the corner.
        Assert.Equal({0.21, 0.01, 0.23, 0.01 + 0.00573}, Draw(New TolTableProperties With {.SelectPos = Pos.BottomRight}, Frame), T)
        Assert.Equal(0.41, Draw(New TolTableProperties With {.SelectPos = Pos.BottomRight, .BreiteMass = 0.3}, Frame)(2), 6)
        Assert.Equal({0.41, 0.287 - 0.00573}, Draw(New TolTableProperties With {.SelectPos = Pos.TopRight}, Frame).Skip(2), T)
        ' Left corner: right of the text box that the table (5 columns wide) would overlap.
        Dim Wide As New TolTableProperties With {.SelectPos = Pos.BottomLeft, .TabellenForm = TolTableProperties.TableForm.UpperLower,
                                                 .BreiteAbmass = 0.005, .BreiteGrenzmass = 0.005, .BreiteHoechstmass = 0.02, .BreiteMindestmass = 0.02}
        Assert.Equal({0.06, 0.01, 0.11}, Draw(Wide, Frame).Take(3), T)
        ' No visible background: the sheet corner.
        Assert.Equal({0.0, 0.0}, Draw(New TolTableProperties With {.SelectPos = Pos.BottomLeft}, Frame.Replace("'true'>", "'false'>")).Take(2), T)
    End Sub

    <Fact>
    Public Sub T5OptionsDefaultsAndUserProfile()
        Dim O As New ClsOptions
        Assert.Equal(Pos.TopLeft, O.TolTableAttributes.SelectPos)
        Assert.Equal(0.00573, O.TolTableAttributes.LineHeight)
        Assert.True(O.Form1Attributes.SettingsFormFloating)
        Dim Text As String = File.ReadAllText(Profile)
        Assert.Contains("<section name=""ClsTab"">", Text)
        Assert.Contains("<entry name=""Height"">0.00573</entry>", Text)
        Assert.DoesNotContain("RandOffset", Text)

        ' Saved under a German culture, read back the same; RandOffset is not browsable, not saved.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        With O.TolTableAttributes
            .SelectPos = Pos.BottomRight : .LineHeight = 0.0061 : .Schriftart = "Arial" : .AutoAlign = True : .RandOffset = 0.001
        End With
        O.Form1Attributes.SettingsFormTop = 77
        O.SaveUserChanges()
        Text = File.ReadAllText(Profile)
        Assert.Contains("<entry name=""SelectPos"">4</entry>", Text)
        Assert.Contains("<entry name=""Height"">0.0061</entry>", Text)
        O = New ClsOptions
        With O.TolTableAttributes
            Assert.Equal("BottomRight 0,0061 Arial True 0 77", String.Join(" ", .SelectPos, .LineHeight, .Schriftart, .AutoAlign, .RandOffset, O.Form1Attributes.SettingsFormTop))
        End With

        ' ReadUserChanges drops unsaved changes.
        O.TolTableAttributes.Schriftart = "Courier"
        O.ReadUserChanges()
        Assert.Equal("Arial", O.TolTableAttributes.Schriftart)
    End Sub

    ''' <summary>Compares doubles to 6 decimal places.</summary>
    Private Class Tolerance
        Implements IEqualityComparer(Of Double)
        Public Function Equals1(ByVal x As Double, ByVal y As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
            Return Math.Abs(x - y) < 0.0000005
        End Function
        Public Function GetHashCode1(ByVal obj As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
            Return 0
        End Function
    End Class
End Class
