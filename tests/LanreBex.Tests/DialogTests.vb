Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports SolidEdgeDraft
Imports LanreBex.TolTableProperties

' The tool keeps the open drawing in module fields (SE_TolTabelle), as Solid Edge runs one command
' at a time; so the tests of this assembly run one after another.

''' <summary>
''' The table properties dialog (frmMain) as the tool starts it: command 1 on a copy of the sample
''' drawing in the Solid Edge stand-in, the controls set and the buttons clicked in-process.
''' </summary>
Public Class DialogTests
    Inherits TestBase
    ''' <summary>
    ''' Drives the fit table properties dialog end to end against the in-memory drawing. Each test
    ''' opens its own temporary copy of the sample drawing, starts a tool command, edits controls
    ''' through helpers that mimic the user, and checks both the dialog and the text boxes drawn on
    ''' the table layer. Shown flattens the dialog into comparable lines, Rows and Edges read the
    ''' drawn table back, and Messages catches modal message boxes. Saved settings are read back
    ''' from the sheet, its background or the user options, and the one test that changes the user
    ''' profile writes it back at the end.
    ''' </summary>
    Private ReadOnly App As New SolidEdgeFramework.Application
    Private ReadOnly Doc As DraftDocument
    Private ReadOnly Tool As New VALRETIATool

    Public Sub New()
        ' xUnit constructs the class anew for each test, so every test works on its own copy and
        ' the sample file is never changed; GetTempFileName creates the empty file that Copy then
        ' overwrites.
        Dim FileName As String = Path.GetTempFileName
        File.Copy("Drawing1.xml", FileName, True)
        Doc = DrawingFile.Open(App, FileName)
        Tool.InitializeTool("en-US", App)
    End Sub

    ''' <summary>Starts the properties command, on a sheet that carries Attributes if given.</summary>
    Private Function Start(Optional ByVal Attributes As TolTableProperties = Nothing) As frmMain
        ' The attributes are written before the command starts, so the dialog opens showing them
        ' as the sheet's saved settings.
        If Attributes IsNot Nothing Then SavePasTabAttributes(Doc.ActiveSheet, Attributes)
        Tool.StartCommand(1, Doc)
        ' The same dialog instance comes back on a later start (PropertiesCommand checks this), so
        ' the last visible one is taken.
        Return Application.OpenForms.OfType(Of frmMain).Last(Function(f) f.Visible)
    End Function

    Private Shared Sub Press(ByVal F As frmMain, ByVal Button As ToolBarButton)
        ' WinForms ToolBar buttons have no PerformClick, so the protected OnButtonClick is invoked
        ' by reflection; it raises ButtonClick as a mouse click would.
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F.ToolBar1, {New ToolBarButtonClickEventArgs(Button)})
    End Sub

    ''' <summary>Types into a box on its tab and leaves it, as the user does.</summary>
    Private Shared Sub Edit(ByVal F As frmMain, ByVal Box As TextBox, ByVal Text As String)
        Dim Page As Control = Box
        ' Climbs to the enclosing tab page and selects it, because a control on a page that is not
        ' shown cannot take focus and its leave and validation would then never run.
        Do Until TypeOf Page Is TabPage
            Page = Page.Parent
        Loop
        F.TabControl1.SelectedTab = CType(Page, TabPage)
        F.ActiveControl = Box
        Box.Text = Text
        ' A Text set from code is not a keystroke, so the box is marked as modified by hand, as
        ' typing would leave it.
        Box.Modified = True
        ' Moving focus to OK makes the box lose focus and validate; that is where a bad number is
        ' rejected and focus is held in the box (see InvalidNumberKeepsOldValue).
        F.ActiveControl = F.ButtonOK
    End Sub

    ''' <summary>Runs Act and closes the message boxes it shows (a MessageBoxForm under Mono); returns their texts.</summary>
    Private Shared Function Messages(ByVal Act As Action) As String
        Dim Texts As New List(Of String)
        ' A modal message box runs its own message loop, so this timer still ticks every 50 ms
        ' while Act is blocked and can close the box. When Act shows no box, the result is an
        ' empty string.
        Using T As New Timer With {.Interval = 50, .Enabled = True}
            AddHandler T.Tick, Sub()
                                   For Each M In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType.Name = "MessageBoxForm").ToList
                                       ' Caption and text are joined, giving entries such as
                                       ' "Error: Invalid number!".
                                       Texts.Add(M.Text & ": " & CStr(M.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(M)))
                                       M.Close()
                                   Next
                               End Sub
            Act()
        End Using
        Return String.Join("|", Texts)
    End Function

    Private Function Table() As List(Of SolidEdgeFrameworkSupport.TextBox)
        ' The table is recognised only by its layer; other text boxes on the sheet are ignored.
        Return Doc.ActiveSheet.TextBoxes.All.Where(Function(b) b.Layer = "Passmaß").ToList
    End Function

    ''' <summary>The table's texts, row by row from top to bottom, cells from left to right.</summary>
    Private Function Rows() As String
        ' Cells of one row share the same Y, and Y grows upwards, so descending keys list the
        ' header row first when it is on top. A line break inside a cell becomes "/", as in
        ' "-0.007/-0.020".
        Return String.Join(vbLf, Table.GroupBy(Function(b) b.Y).OrderByDescending(Function(g) g.Key).Select(
                           Function(g) String.Join(" | ", g.OrderBy(Function(b) b.X).Select(Function(b) b.Text.Replace(vbLf, "/")))))
    End Function

    ''' <summary>What the dialog shows, tab by tab.</summary>
    Private Shared Function Shown(ByVal F As frmMain) As String
        ' Selecting the second tab first lets its controls, such as the preview pictures, report
        ' their own Visible state; WinForms reads any control on a page that is not shown as not
        ' visible.
        F.TabControl1.SelectedIndex = 1
        Return String.Join(vbLf, {
            F.Text & ": " & String.Join(", ", F.TabControl1.TabPages.Cast(Of TabPage).Select(Function(p) p.Text)),
            String.Join(", ", {F.RadioBottomLeft, F.RadioTopLeft, F.RadioTopRight, F.RadioBottomRight}.Where(Function(r) r.Checked).Select(Function(r) r.Name)) &
                If(F.CheckBoxAutoDock.Checked, ", " & F.CheckBoxAutoDock.Text, ""),
            String.Join(", ", Margins(F).Select(Function(b) If(b.Enabled, "[" & b.Text & "]", b.Text))),
            F.LblSheetInfo.Text.Replace(vbLf, ", "),
            F.cboFont.Text & If(F.cboFont.Items.Contains(F.cboFont.Text), " (listed) ", " ") & F.TextBoxTextHeight.Text & ", line " & F.cboLineWidth.Text & " of " & F.cboLineWidth.Items.Count,
            If(F.RadioHeaderTop.Checked, F.RadioHeaderTop.Text, F.RadioHeaderBottom.Text) & ", " & F.CboColMode.Text & ", " &
                String.Join("", {F.PictureBox4, F.PictureBox5, F.PictureBox6, F.PictureBox7, F.PictureBox8}.Select(Function(p) If(p.Visible, "X", "-"))),
            String.Join(", ", {F.TextBoxColumn1, F.TextBoxColumn2, F.TextBoxColumn3, F.TextBoxColumn4, F.TextBoxColumn5}.Select(Function(b) b.Text)),
            String.Join(", ", {F.CboAlign1, F.CboAlign2, F.CboAlign3, F.CboAlign4, F.CboAlign5}.Select(Function(c) c.Text)),
            String.Join(", ", {F.CboDecimalsValue.Text, F.CboDecimalsTol.Text, F.CboDecimalsUpper.Text, F.TxtDecimalsLower.Text, F.TxtDecimalsLimits.Text}),
            String.Join(", ", {F.CheckBoxSortDirection, F.ChkUseSEDispValue}.Where(Function(c) c.Checked).Select(Function(c) c.Text)),
            String.Join(", ", {F.TBBAllDims, F.TBBTolDims, F.TBBLimitDims}.Where(Function(b) b.Pushed).Select(Function(b) b.ToolTipText)) & If(F.TBBDelete.Enabled, ", delete", "")})
    End Function

    ''' <summary>The table's edges in mm: left, bottom, right, top.</summary>
    Private Function Edges() As Double()
        Dim T = Table()
        Dim Ys = T.Select(Function(b) b.Y).Distinct.OrderBy(Function(y) y).ToList
        ' The top edge is extrapolated from the two highest rows, assuming equal row spacing: rows
        ' at 280 and 283 mm give 2 × 283 − 280 = 286 mm. This needs at least two distinct rows.
        ' Metres are turned into millimetres and rounded to two decimals.
        Return {T.Min(Function(b) b.X), Ys(0), T.Max(Function(b) b.X + b.Width), 2 * Ys.Last - Ys(Ys.Count - 2)}.Select(Function(v) Math.Round(v * 1000, 2)).ToArray
    End Function

    Private Shared Function Margins(ByVal F As frmMain) As TextBox()
        ' Runs round the sheet two boxes per corner, in the order bottom-left, top-left,
        ' top-right, bottom-right, matching the corner order used in CornersAndMargins.
        Return {F.TextBoxBottomL, F.TextBoxLeftB, F.TextBoxLeftT, F.TextBoxTopL, F.TextBoxTopR, F.TextBoxRightT, F.TextBoxRightB, F.TextBoxBottomR}
    End Function

    <Fact>
    Public Sub PropertiesCommand()
        ' At least two installed fonts are needed, as the test switches from the first to the
        ' second.
        Dim Fonts As String() = New Drawing.Text.InstalledFontCollection().Families.Select(Function(x) x.Name).ToArray
        ' Metre values appear in the dialog as millimetres: RightB 0.007 is the enabled "[7.00
        ' mm]", BreiteMass 0.03 the first column's "30.00 mm", and RundenMass 1 the first decimals
        ' entry "0,1".
        Dim F As frmMain = Start(New TolTableProperties With {
            .SelectPos = TablePosition.BottomRight, .RightB = 0.007, .BottomR = 0.009, .Schriftart = Fonts(0), .Schriftgrad = 0.005,
            .LineWidth = 0.00035, .ColumnHeaderAtTop = False, .TabellenForm = TableForm.ToleranceUpperLower, .BreiteMass = 0.03,
            .HAlignMass = SETextHzAlignment.TextHzAlignRight, .RundenMass = 1, .RundenGrenze = 4, .SortAscending = False,
            .UseSEValueDisplay = False, .Filter = DimFilterConstants.OnlyClasses})
        Assert.Equal("Fit table: 1. Insert point, 2. Table, 3. Columns" & vbLf &
                     "RadioBottomRight" & vbLf &
                     "5.00 mm, 5.00 mm, 5.00 mm, 5.00 mm, 5.00 mm, 5.00 mm, [7.00 mm], [9.00 mm]" & vbLf &
                     "A3, Sheet size:, Height: 297.00 mm, Width: 420.00 mm" & vbLf &
                     Fonts(0) & " (listed) 5.00 mm, line 0.35 mm of 9" & vbLf &
                     "Bottom, Fit / Deviations / Max. size / Min. size, ---X-" & vbLf &
                     "30.00 mm, 36.00 mm, 33.00 mm, 33.00 mm, 24.00 mm" & vbLf &
                     "Right, Center, Center, Center, Center" & vbLf &
                     "0,1, 0,123, 0,1234, 0,1234, 0,1234" & vbLf & vbLf &
                     "Select fits only", Shown(F))

        Edit(F, F.TextBoxTextHeight, "4")
        F.cboLineWidth.SelectedIndex = 6
        F.cboFont.SelectedItem = Fonts(1)
        F.RadioHeaderTop.Checked = True
        Edit(F, F.TextBoxColumn3, "35")
        F.CboAlign1.SelectedIndex = 0
        F.CboDecimalsUpper.SelectedIndex = 2
        F.CheckBoxSortDirection.Checked = True
        F.ChkUseSEDispValue.Checked = True
        Press(F, F.TBBRefresh)
        ' The header now sits on top, and ascending sort puts "Ø25 g6" before "Ø25 H7". The size
        ' columns show two decimals because the upper decimals choice also set the lower and limit
        ' ones, as the Again string shows.
        Dim Drawn As String = "Fit | Deviations | Max. size | Min. size" & vbLf &
                              "Ø25 g6 | -0.007/-0.020 | 24.99 | 24.98" & vbLf &
                              "Ø25 H7 | +0.021/  0.000 | 25.02 | 25.00" & vbLf &
                              "40 H7 | +0.025/  0.000 | 40.03 | 40.00" & vbLf &
                              "40 k6 | +0.018/+0.002 | 40.02 | 40.00"
        Assert.Equal(Drawn, Rows())
        Dim Header = Table.Where(Function(b) b.Text = "Max. size").Single
        ' The widened third column gives "Max. size" a 35 mm box with 4 mm text. The right edge
        ' lies at 420 − 7 = 413 mm, the A3 width less RightB.
        Assert.Equal({0.035, 0.004, 413.0}, {Math.Round(Header.Width, 6), Header.Edit.TextSize, Math.Round(Table.Max(Function(b) b.X + b.Width) * 1000, 2)})
        ' Line width index 6 is the "1.00 mm" entry, stored as 0.001 m on every box.
        Assert.True(Table.All(Function(b) b.BorderLineWidth = 0.001 AndAlso b.Edit.Font = Fonts(1)))
        Dim Left As Double = Table.Min(Function(b) b.X)
        ' CboAlign1 index 0 left-aligns the first column's data cells; its header cell "Fit" is
        ' left out of the check.
        Assert.True(Table.Where(Function(b) b.X = Left And b.Text <> "Fit").All(Function(b) b.Edit.HorizontalAlignment = SETextHzAlignment.TextHzAlignLeft))

        ' OK draws and saves; the refresh command draws the same table from what was saved
        F.ButtonOK.PerformClick()
        Assert.False(F.Visible)
        Assert.Equal(0.004, ReadPasTabAttributes(Doc.ActiveSheet).Schriftgrad)
        ' Command 0 redraws from the sheet's saved attributes, so an identical table shows that OK
        ' stored everything that shapes it.
        Tool.StartCommand(0, Doc)
        Assert.Equal(Drawn, Rows())

        ' the next start shows the sheet's settings again, now with a table to delete
        Dim G As frmMain = Start()
        Assert.Same(F, G)
        Dim Again As String = Shown(G)
        Assert.Equal("Fit table: 1. Insert point, 2. Table, 3. Columns" & vbLf &
                     "RadioBottomRight" & vbLf &
                     "5.00 mm, 5.00 mm, 5.00 mm, 5.00 mm, 5.00 mm, 5.00 mm, [7.00 mm], [9.00 mm]" & vbLf &
                     "A3, Sheet size:, Height: 297.00 mm, Width: 420.00 mm" & vbLf &
                     Fonts(1) & " (listed) 4.00 mm, line 1.00 mm of 9" & vbLf &
                     "Top, Fit / Deviations / Max. size / Min. size, ---X-" & vbLf &
                     "30.00 mm, 36.00 mm, 35.00 mm, 33.00 mm, 24.00 mm" & vbLf &
                     "Left, Center, Center, Center, Center" & vbLf &
                     "0,1, 0,123, 0,12, 0,12, 0,12" & vbLf &
                     "Sort ascending, Use displayed dimension value" & vbLf &
                     "Select fits only, delete", Again)
        ' what Abort dropped is not shown at the next start
        Edit(G, G.TextBoxColumn1, "40")
        G.cboFont.SelectedItem = Fonts(0)
        G.ButtonAbort.PerformClick()
        Assert.Equal(Drawn, Rows())
        Assert.Equal(Again, Shown(Start()))
        ' G is the dialog the Start inside the assertion showed again, so this closes it and
        ' leaves no visible frmMain behind.
        G.ButtonAbort.PerformClick()
    End Sub

    <Fact>
    Public Sub CornersAndMargins()
        ' Empty properties give the default margins. The eight boxes are then filled directly,
        ' without Edit, so no validation runs; the values are used at the next refresh.
        Dim F As frmMain = Start(New TolTableProperties)
        ' Substring(7) strips the "TextBox" prefix, leaving names such as "BottomL".
        Dim Enabled = Function() String.Join(" ", Margins(F).Where(Function(b) b.Enabled).Select(Function(b) b.Name.Substring(7)))
        Dim Values = {"9", "7", "6", "8", "11", "12", "13", "14"}
        For i As Integer = 0 To 7
            Margins(F)(i).Text = Values(i)
        Next
        ' each corner enables its two margins, which keep the table off the sheet's edges (mm)
        Dim Corners = {F.RadioBottomLeft, F.RadioTopLeft, F.RadioTopRight, F.RadioBottomRight}
        ' On A3 (420 × 297 mm): bottom-left gives left LeftB 7 and bottom BottomL 9. Top-left
        ' gives left LeftT 6 and top 297 − TopL 8 = 289. Top-right gives right 420 − RightT 12 =
        ' 408 and top 297 − TopR 11 = 286. Bottom-right gives right 420 − RightB 13 = 407 and
        ' bottom BottomR 14.
        Dim Expected = {"BottomL LeftB: left 7, bottom 9", "LeftT TopL: left 6, top 289", "TopR RightT: right 408, top 286", "RightB BottomR: right 407, bottom 14"}
        For i As Integer = 0 To 3
            Corners(i).Checked = True
            Press(F, F.TBBRefresh)
            Dim E As Double() = Edges()
            ' Only the two edges a corner fixes are compared: left for the left corners, bottom
            ' for the bottom ones.
            Assert.Equal(Expected(i), Enabled() & ": " & If(i < 2, "left " & E(0), "right " & E(2)) & ", " & If(i = 0 Or i = 3, "bottom " & E(1), "top " & E(3)))
        Next
        ' auto-align disables them all, also when the corner changes, and docks the table to the frame
        F.CheckBoxAutoDock.Checked = True
        F.RadioTopLeft.Checked = True
        Assert.Equal("", Enabled())
        Press(F, F.TBBRefresh)
        Assert.Equal({20.0, 287.0}, {Edges()(0), Edges()(3)})
        F.CheckBoxAutoDock.Checked = False
        Assert.Equal("LeftT TopL", Enabled())
        F.ButtonOK.PerformClick()
        Dim Saved As TolTableProperties = ReadPasTabAttributes(Doc.ActiveSheet)
        ' The typed millimetres are stored in metres, 6 becoming 0.006, even for boxes that
        ' auto-align had disabled in between.
        Assert.Equal({0.006, 0.008, 0.011, 0.012}, {Saved.LeftT, Saved.TopL, Saved.TopR, Saved.RightT})
    End Sub

    <Fact>
    Public Sub InvalidNumberKeepsOldValue()
        Dim F As frmMain = Start(New TolTableProperties)
        ' the value kept is what Save to background stores
        Dim Kept = Function()
                       ' Save to background gives a read-back of the current values without
                       ' closing the dialog with OK.
                       Press(F, F.TBBSaveBackground)
                       Dim A As TolTableProperties = ReadPasTabAttributes(Doc.ActiveSheet.Background)
                       Return {A.TopL, A.Schriftgrad}
                   End Function
        ' Each entry holds a box, a rejected text (negative, empty, not a number) and a valid text
        ' equal to the default, so the kept values stay at 5 mm and 3.5 mm for the next entry.
        For Each Typed In {(F.TextBoxTopL, "-3", "5"), (F.TextBoxTextHeight, "", "3.5"), (F.TextBoxTextHeight, "abc", "3.5")}
            Assert.Equal("Error: Invalid number!", Messages(Sub() Edit(F, Typed.Item1, Typed.Item2)))
            Assert.Same(Typed.Item1, F.ActiveControl)
            Assert.Equal({0.005, 0.0035}, Kept())
            Assert.Equal("", Messages(Sub() Edit(F, Typed.Item1, Typed.Item3)))
        Next
        F.ButtonAbort.PerformClick()
    End Sub

    <Fact>
    Public Sub TableFormAndPreview()
        Dim F As frmMain = Start()
        Dim Pictures = {F.PictureBox4, F.PictureBox5, F.PictureBox6, F.PictureBox7, F.PictureBox8}
        Dim Labels = {F.LblCol1, F.LblCol2, F.LblCol3, F.LblCol4, F.LblCol5}
        F.TabControl1.SelectedIndex = 1
        For i As Integer = 0 To 4
            F.CboColMode.SelectedIndex = i
            ' Each table form shows exactly one preview picture, the one at the combo's index.
            Assert.Equal(i, Array.FindIndex(Pictures, Function(p) p.Visible))
            Assert.Equal(1, Pictures.Count(Function(p) p.Visible))
            ' the caption names the columns printed, shown green on the columns tab, and drawn as the header
            Assert.Equal(F.CboColMode.Text, F.Label5.Text)
            Assert.Equal(F.CboColMode.Text, String.Join(" / ", Labels.Where(Function(l) l.ForeColor = Drawing.Color.Green).Select(Function(l) l.Text)))
            Press(F, F.TBBRefresh)
            Assert.Equal(F.CboColMode.Text, Rows.Split(CChar(vbLf))(0).Replace(" | ", " / "))
        Next
        ' Sheet size codes shape the sheet preview, each pair tall then wide.
        F.BlattInfoAnzeigen("12")
        F.BlattInfoAnzeigen("13")
        Assert.True(F.Panel1.Width > F.Panel1.Height)
        F.ButtonOK.PerformClick()
        ' The last form chosen, index 4, is saved as UpperLower.
        Assert.Equal(TableForm.UpperLower, ReadPasTabAttributes(Doc.ActiveSheet).TabellenForm)
    End Sub

    <Fact>
    Public Sub AbortAfterNewTable()
        Dim F As frmMain = Start()
        ' The copied sheet starts without a table, so delete is disabled.
        Assert.False(F.TBBDelete.Enabled)
        Press(F, F.TBBRefresh)
        Assert.NotEmpty(Table)
        Assert.True(F.TBBDelete.Enabled)
        F.ButtonAbort.PerformClick()
        Assert.Empty(Table)
        ' Abort on a sheet that had no table removes the table just drawn and leaves no
        ' attributes.
        Assert.False(HasPasTabAttributes(Doc.ActiveSheet))
        ' a table that was there before is drawn again as it was
        Tool.StartCommand(0, Doc)
        Dim Before As String = Rows()
        F = Start()
        ' Index 4 changes the columns, so the redraw differs from Before until Abort restores it.
        F.CboColMode.SelectedIndex = 4
        Press(F, F.TBBRefresh)
        Assert.NotEqual(Before, Rows())
        F.ButtonAbort.PerformClick()
        Assert.Equal(Before, Rows())
    End Sub

    <Fact>
    Public Sub OkAfterDelete()
        ' A table is drawn first so that the dialog opens with delete enabled.
        Tool.StartCommand(0, Doc)
        Dim F As frmMain = Start()
        Assert.True(F.TBBDelete.Enabled)
        Press(F, F.TBBDelete)
        Assert.Empty(Table)
        Assert.False(HasPasTabAttributes(Doc.ActiveSheet))
        Assert.False(F.TBBDelete.Enabled)
        F.ButtonOK.PerformClick()
        Assert.Empty(Table)
        Assert.False(HasPasTabAttributes(Doc.ActiveSheet))
        ' Layers.Item is 1-based, hence the range from 1. OK after a delete also removes the
        ' table's layer.
        Assert.DoesNotContain("Passmaß", Enumerable.Range(1, Doc.ActiveSheet.Layers.Count).Select(Function(i) Doc.ActiveSheet.Layers.Item(i).Name))
    End Sub

    <Fact>
    Public Sub FiltersSavingAndPin()
        Dim F As frmMain = Start()
        ' Takes the first cell of every row below the header.
        Dim Fits = Function() String.Join(", ", Rows.Split(CChar(vbLf)).Skip(1).Select(Function(r) r.Split("|"c)(0).Trim))
        Dim Filters = {F.TBBAllDims, F.TBBTolDims, F.TBBLimitDims}
        ' Index 0 lists every dimension, index 1 only those with a fit class, and index 2 the rest
        ' (plain sizes and the angle).
        Dim Expected = {"Ø25 g6, Ø25 H7, 30.00, 40 H7, 40 k6, 60, 45°", "Ø25 g6, Ø25 H7, 40 H7, 40 k6", "30.00, 60, 45°"}
        For i As Integer = 2 To 0 Step -1
            Press(F, Filters(i))
            ' The filter buttons act as one choice: pressing one leaves only it pushed.
            Assert.Equal({i}, Enumerable.Range(0, 3).Where(Function(j) Filters(j).Pushed))
            Press(F, F.TBBRefresh)
            Assert.Equal(Expected(i), Fits())
        Next

        F.CboColMode.SelectedIndex = 2
        Press(F, F.TBBSaveBackground)
        Assert.Equal(TableForm.TolerancesLimits, ReadPasTabAttributes(Doc.ActiveSheet.Background).TabellenForm)
        ' Saving to the background leaves the active sheet without attributes.
        Assert.False(HasPasTabAttributes(Doc.ActiveSheet))
        ' the user profile is put back at the end, as the options save it again on TerminateTool
        Dim UserDefaults As TolTableProperties = New ClsOptions().TolTableAttributes
        Try
            Press(F, F.TBBSaveUser)
            Assert.Equal(TableForm.TolerancesLimits, New ClsOptions().TolTableAttributes.TabellenForm)

            ' the pin docks the dialog to the application window (no window here: default place)
            ' and the user options keep it for the next session
            Assert.True(F.WindowFloat.Checked)
            F.Location = New Drawing.Point(300, 200)
            F.WindowFloat.PerformClick()
            Assert.Equal(New Drawing.Point(FORM_DEF_X, FORM_DEF_Y), F.Location)
            F.ButtonAbort.PerformClick()
            ' TerminateTool writes the options, so the next tool instance opens a new dialog with
            ' the pin state saved here.
            Tool.TerminateTool()
            Dim Next1 As New VALRETIATool
            Next1.InitializeTool("en-US", App)
            Next1.StartCommand(1, Doc)
            Dim G As frmMain = Application.OpenForms.OfType(Of frmMain).Last(Function(x) x.Visible)
            Assert.NotSame(F, G)
            Assert.False(G.WindowFloat.Checked)
            G.WindowFloat.PerformClick()
            G.ButtonAbort.PerformClick()
            Next1.TerminateTool()
            ' The second click made the dialog float again, and this TerminateTool saved that.
            Assert.True(New ClsOptions().Form1Attributes.SettingsFormFloating)
        Finally
            ' VB needs Call to invoke a method on a New expression; this overwrites what
            ' TBBSaveUser stored with the profile read before it.
            Call New ClsOptions().SaveOptionsByObjectProperties(UserDefaults, ClsOptions.OptionEntry.OptionScope.PrivateOption)
        End Try
    End Sub
End Class
