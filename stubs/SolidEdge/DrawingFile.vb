' Stand-in of Solid Edge (the host CAD system): reads a drawing from a plain XML file into the
' stand-in's objects and writes it back. Not a Solid Edge file format.
Imports System.Globalization
Imports System.IO
Imports System.Xml.Linq
Imports SolidEdgeFramework
Imports SolidEdgeFrameworkSupport
Imports SolidEdgeDraft

''' <summary>
''' &lt;Drawing version language classFit units&gt; holds &lt;Sheet name section
''' width height background backgroundVisible activeLayer&gt; elements, each with Layer,
''' TextBox, Dimension, Line, Group, Block and AttributeSet children. Lengths are in metres.
''' </summary>
Public Module DrawingFile
    Public Const DraftEnvironment As String = "Detail"
    Public Const DraftCatID As String = "{08244193-B78D-11d2-9216-00C04F79BE98}"
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Private Function Num(ByVal E As XElement, ByVal Name As String, Optional ByVal DefaultValue As Double = 0) As Double
        Dim A = E.Attribute(Name)
        Return If(A Is Nothing, DefaultValue, Double.Parse(A.Value, Inv))
    End Function

    Private Function Txt(ByVal E As XElement, ByVal Name As String, Optional ByVal DefaultValue As String = "") As String
        Dim A = E.Attribute(Name)
        Return If(A Is Nothing, DefaultValue, A.Value)
    End Function

    Private Function Flag(ByVal E As XElement, ByVal Name As String) As Boolean
        Return Txt(E, Name, "false") = "true"
    End Function

    Private Function S(ByVal Value As Double) As String
        Return Value.ToString("R", Inv)
    End Function

    ''' <summary>Opens the drawing as the application's active document in the Draft environment.</summary>
    Public Function Open(ByVal App As Application, ByVal FileName As String) As DraftDocument
        ' Parses a plain XML text, whereas Solid Edge opens its own draft file format through the
        ' application's Documents collection.
        Dim Root As XElement = XDocument.Parse(File.ReadAllText(FileName)).Root
        Dim Doc As New DraftDocument With {.Name = Path.GetFileName(FileName), .FullName = Path.GetFullPath(FileName), .Application = App}
        App.Version = Txt(Root, "version", App.Version)
        ' The drawing sets the installation language here, default 1031, whereas in Solid Edge
        ' SEInstallData reports the language of the installation itself.
        SolidEdgeInstallData.SEInstallData.LanguageID = CInt(Num(Root, "language", 1031))
        Dim ClassFit As String = Txt(Root, "classFit", "ClassFits.txt")
        App.GlobalParameters(ApplicationGlobalConstants.seApplicationGlobalClassFit) =
            Path.Combine(Path.GetDirectoryName(GetType(DrawingFile).Assembly.Location), ClassFit)
        Doc.UnitsOfMeasure.Item(1).Units = CType([Enum].Parse(GetType(DistanceUnitConstants), Txt(Root, "units", "igMillimeters")), Integer)
        For Each SE In Root.Elements("Sheet")
            Dim Sh As New Sheet With {.Name = Txt(SE, "name"), .BackgroundVisible = Flag(SE, "backgroundVisible")}
            Sh.Section.Type = If(Txt(SE, "section") = "Background", SheetSectionTypeConstants.igBackgroundSection, SheetSectionTypeConstants.igWorkingSection)
            Sh.SheetSetup.SheetWidth = Num(SE, "width", 0.42)
            Sh.SheetSetup.SheetHeight = Num(SE, "height", 0.297)
            For Each LE In SE.Elements("Layer")
                If Sh.Layers.List.Find(Function(l) l.Name = Txt(LE, "name")) Is Nothing Then Sh.Layers.Add(Txt(LE, "name"))
            Next
            For Each TE In SE.Elements("TextBox")
                Dim Box As TextBox = Sh.TextBoxes.Add(Num(TE, "x"), Num(TE, "y"), 0)
                Box.Text = Txt(TE, "text") : Box.Layer = Txt(TE, "layer", Box.Layer)
                Box.FixedWidth = Num(TE, "width") : Box.FixedHeight = Num(TE, "height")
                Box.Edit.TextSize = Num(TE, "size", 0.0035) : Box.Edit.Font = Txt(TE, "font", Box.Edit.Font)
                Box.Edit.HorizontalAlignment = CType(Num(TE, "align"), TextHorizontalAlignmentConstants)
                Box.BorderOffset = Num(TE, "borderOffset") : Box.BorderLineWidth = Num(TE, "borderWidth")
            Next
            For Each DE In SE.Elements("Dimension")
                Dim D As New Dimension With {.Value = Num(DE, "value"), .DimensionType = CInt(Num(DE, "type", 1)),
                    .DisplayType = CType(Num(DE, "display", 1), DimDispTypeConstants), .UseStandardLimitAndFitTolerance = Flag(DE, "fit"),
                    .PrimaryToleranceSymbol = Txt(DE, "symbol"), .HoleClassString = Txt(DE, "hole"), .ShaftClassString = Txt(DE, "shaft"),
                    .PrimaryUpperTolerance = Txt(DE, "upper"), .PrimaryLowerTolerance = Txt(DE, "lower"), .Document = Doc}
                D.Style.AutoSuppressDiameter = Flag(DE, "suppressDiameter")
                D.Style.AngularUnits = CInt(Num(DE, "angularUnits"))
                D.DisplayData.Texts.AddRange(Txt(DE, "texts").Split("|"c))
                Sh.Dimensions.All.Add(D)
            Next
            ReadLines(SE, Sh.Lines2d)
            For Each GE In SE.Elements("Group")
                Dim G As New Group
                ReadLines(GE, G.Lines2d)
                Sh.Groups.All.Add(G)
            Next
            For Each BE In SE.Elements("Block")
                Dim B As New BlockOccurrence
                ReadLines(BE, B.BlockView.Lines2d)
                Sh.BlockOccurrences.All.Add(B)
            Next
            For Each AE In SE.Elements("AttributeSet")
                Dim ASet As AttributeSet = Sh.AttributeSets.Add(Txt(AE, "name"))
                For Each A In AE.Elements("Attribute")
                    ASet.Value(Txt(A, "name")) = A.Value
                Next
            Next
            Dim Active As Layer = Sh.Layers.List.Find(Function(l) l.Name = Txt(SE, "activeLayer", "Default"))
            If Active IsNot Nothing Then Sh.Layers.ActiveLayer = Active
            Doc.Sheets.Add(Sh)
        Next
        For Each SE In Root.Elements("Sheet")
            Dim Sh As Sheet = Doc.Sheets.Find(Function(x) x.Name = Txt(SE, "name"))
            Sh.Background = Doc.Sheets.Find(Function(x) x.Name = Txt(SE, "background", Nothing))
            If Flag(SE, "active") OrElse Doc.ActiveSheet Is Nothing AndAlso Sh.Section.Type = SheetSectionTypeConstants.igWorkingSection Then Doc.ActiveSheet = Sh
        Next
        App.ActiveDocument = Doc
        If App.Environments(DraftEnvironment) Is Nothing Then App.Environments.Add(DraftEnvironment, DraftCatID)
        App.ActiveEnvironment = DraftEnvironment
        Return Doc
    End Function

    Private Sub ReadLines(ByVal E As XElement, ByVal Lines As Lines2d)
        For Each LE In E.Elements("Line")
            Lines.All.Add(New Line2d With {.X1 = Num(LE, "x1"), .Y1 = Num(LE, "y1"), .X2 = Num(LE, "x2"), .Y2 = Num(LE, "y2")})
        Next
    End Sub

    Private Function WriteLines(ByVal Lines As Lines2d) As IEnumerable(Of XElement)
        Return Lines.All.Select(Function(l) <Line x1=<%= S(l.X1) %> y1=<%= S(l.Y1) %> x2=<%= S(l.X2) %> y2=<%= S(l.Y2) %>/>)
    End Function

    ''' <summary>Writes the document back to its file, text boxes, layers and attributes included.</summary>
    Public Sub Save(ByVal Doc As DraftDocument, ByVal FileName As String)
        Dim App As Application = Doc.Application
        Dim Root = <Drawing version=<%= App.Version %> language=<%= SolidEdgeInstallData.SEInstallData.LanguageID %>
                       classFit=<%= Path.GetFileName(CStr(App.GlobalParameters(ApplicationGlobalConstants.seApplicationGlobalClassFit))) %>
                       units=<%= CType(Doc.UnitsOfMeasure.Item(1).Units, DistanceUnitConstants).ToString %>>
                       <%= From Sh In Doc.Sheets Select
                           <Sheet name=<%= Sh.Name %> section=<%= If(Sh.Section.Type = SheetSectionTypeConstants.igBackgroundSection, "Background", "Working") %>
                               width=<%= S(Sh.SheetSetup.SheetWidth) %> height=<%= S(Sh.SheetSetup.SheetHeight) %>
                               background=<%= If(Sh.Background Is Nothing, Nothing, Sh.Background.Name) %> backgroundVisible=<%= If(Sh.BackgroundVisible, "true", "false") %>
                               activeLayer=<%= Sh.Layers.ActiveLayer.Name %> active=<%= If(Sh Is Doc.ActiveSheet, "true", Nothing) %>>
                               <%= From L In Sh.Layers.List Select <Layer name=<%= L.Name %>/> %>
                               <%= From D In Sh.Dimensions.All Select
                                   <Dimension value=<%= S(D.Value) %> type=<%= D.DimensionType %> display=<%= CInt(D.DisplayType) %>
                                       fit=<%= If(D.UseStandardLimitAndFitTolerance, "true", "false") %> symbol=<%= D.PrimaryToleranceSymbol %>
                                       hole=<%= D.HoleClassString %> shaft=<%= D.ShaftClassString %> upper=<%= D.PrimaryUpperTolerance %>
                                       lower=<%= D.PrimaryLowerTolerance %> texts=<%= String.Join("|", D.DisplayData.Texts) %>
                                       suppressDiameter=<%= If(D.Style.AutoSuppressDiameter, "true", "false") %> angularUnits=<%= D.Style.AngularUnits %>/> %>
                               <%= From T In Sh.TextBoxes.All Select
                                   <TextBox x=<%= S(T.X) %> y=<%= S(T.Y) %> width=<%= S(T.FixedWidth) %> height=<%= S(T.FixedHeight) %>
                                       text=<%= T.Text %> layer=<%= T.Layer %> size=<%= S(T.Edit.TextSize) %> font=<%= T.Edit.Font %>
                                       align=<%= CInt(T.Edit.HorizontalAlignment) %> borderOffset=<%= S(T.BorderOffset) %> borderWidth=<%= S(T.BorderLineWidth) %>/> %>
                               <%= WriteLines(Sh.Lines2d) %>
                               <%= From G In Sh.Groups.All Select <Group><%= WriteLines(G.Lines2d) %></Group> %>
                               <%= From B In Sh.BlockOccurrences.All Select <Block><%= WriteLines(B.BlockView.Lines2d) %></Block> %>
                               <%= From A In Sh.AttributeSets.List Select
                                   <AttributeSet name=<%= A.Name %>><%= From At In A.Values Select <Attribute name=<%= At.Key %>><%= CStr(At.Value) %></Attribute> %></AttributeSet> %>
                           </Sheet> %>
                   </Drawing>
        ' Writes XML text, not the file format that Solid Edge's Save or SaveAs writes.
        File.WriteAllText(FileName, New XDocument(Root).ToString)
    End Sub
End Module
