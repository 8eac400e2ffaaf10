' Fills and validates the tolerance-table dialog, using FormTabAttributes as the shared state that
' every method reads and writes. InitializeForm loads translated captions through the parent's NLS
' lookup, fills the combo boxes once, copies the attribute values into the controls and sets
' initialized last. The Check methods parse text with SE_TolTabelle.ParseLength, show the
' reformatted value and store it in FormTabAttributes, or show a warning and put focus back on the
' box. EPunktAn enables the offset boxes for one insertion corner, and the auto-dock checkbox
' switches between that and all boxes disabled. Column widths are checked only after
' initialization, and again whenever the text height changes.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub CheckBoxAutoDock_CheckedChanged(sender As Object, e As EventArgs) _
        Handles CheckBoxAutoDock.CheckedChanged

        ' Undefined matches no case in EPunktAn, so all eight offset boxes stay disabled while
        ' auto-align is on; turning it off re-enables the two boxes for the stored corner.
        If Me.CheckBoxAutoDock.Checked Then
            ' turning antoalignment ON
            Me.EPunktAn(TolTableProperties.TablePosition.Undefined)  ' set cursor definitely to undefinied
            Me.FormTabAttributes.AutoAlign = True
        Else
            ' turning antoalignment OFF
            Me.EPunktAn(Me.FormTabAttributes.SelectPos)  ' set cursor to previously defined place
            Me.FormTabAttributes.AutoAlign = False
        End If
    End Sub


    ''' <summary>
    ''' make all visible parts of the form ready to work.
    ''' </summary>
    ''' <param name="TCInfo"></param>
    ''' <remarks></remarks>
    Private Sub InitializeForm(ByVal TCInfo As ToolCommandInfo)

        Dim DecimalCaptions() As String
        Dim AlignCaptions() As String

        ' Every caption below is looked up through this parent's NLS object; the reference is
        ' dropped again near the end of the method.
        Dim myParent As ClsToolCommands = Me.MyTCommandInfo.Parent

        ' set start values for commandline
        Me.TBBAllDims.Pushed = False
        Me.TBBTolDims.Pushed = False
        Me.TBBLimitDims.Pushed = False

        ' check relevant commandline buttons
        Select Case Me.FormTabAttributes.Filter
            Case TolTableProperties.DimFilterConstants.TolerancesAndClasses
                Me.TBBAllDims.Pushed = True
            Case TolTableProperties.DimFilterConstants.OnlyClasses
                Me.TBBTolDims.Pushed = True
            Case TolTableProperties.DimFilterConstants.OnlyTolerances
                Me.TBBLimitDims.Pushed = True
        End Select

        ' create tooltip texts dynamic to enable translation
        Me.TBBAllDims.ToolTipText = myParent.NLS.GetNLString("FormMain.ToolBarBtnTolLimTT")            'All dims ("tol & limits")
        Me.TBBTolDims.ToolTipText = myParent.NLS.GetNLString("FormMain.ToolBarBtnTolTT")              'Tol ("tolerance dims only")
        Me.TBBLimitDims.ToolTipText = myParent.NLS.GetNLString("FormMain.ToolBarBtnLimTT")            'Lim ("limit dims only")
        Me.TBBDelete.ToolTipText = myParent.NLS.GetNLString("FormMain.ToolBarBtnDeleteTT")            'Remove DimTable
        Me.TBBRefresh.ToolTipText = myParent.NLS.GetNLString("FormMain.ToolBarBtnRefreshTT")          'Update Info
        Me.TBBSaveBackground.ToolTipText = myParent.NLS.GetNLString("FormMain.ToolBarBtnToBkgTT")     'Save current settings to background
        Me.TBBSaveUser.ToolTipText = myParent.NLS.GetNLString("FormMain.ToolBarBtnToUserTT")          'Save for current user

        ' clean up combobox
        Me.CboColMode.Items.Clear()
        For i As Integer = 0 To 4
            Me.CboColMode.Items.Add(myParent.NLS.GetNLString("FormMain.ToolBarDD" & (i + 1).ToString))
        Next

        ' Picture and column-label colours follow FormTabAttributes.TabellenForm, not the combo's
        ' selection, which is only set near the end of this method.
        Me.UpdateFormPictures()

        ' tab 1
        Me.TabControl1.TabPages(0).Text = myParent.NLS.GetNLString("FormMainTab1.TabText")                              '1. Insert Point
        Me.RadioBottomLeft.Text = myParent.NLS.GetNLString("FormMainTab1.CheckInsertPoint")              '1. Insert Point
        Me.RadioTopLeft.Text = myParent.NLS.GetNLString("FormMainTab1.CheckInsertPoint")                 '1. Insert Point
        Me.RadioTopRight.Text = myParent.NLS.GetNLString("FormMainTab1.CheckInsertPoint")                '1. Insert Point
        Me.RadioBottomRight.Text = myParent.NLS.GetNLString("FormMainTab1.CheckInsertPoint")             '1. Insert Point
        ' Any position other than the four corners, such as Undefined, is stored back as TopLeft,
        ' so SelectPos always names a corner after this point.
        Select Case Me.FormTabAttributes.SelectPos
            Case TolTableProperties.TablePosition.BottomLeft
                Me.RadioBottomLeft.Checked = True
            Case TolTableProperties.TablePosition.TopLeft
                Me.RadioTopLeft.Checked = True
            Case TolTableProperties.TablePosition.TopRight
                Me.RadioTopRight.Checked = True
            Case TolTableProperties.TablePosition.BottomRight
                Me.RadioBottomRight.Checked = True
            Case Else
                Me.FormTabAttributes.SelectPos = LanreBex.TolTableProperties.TablePosition.TopLeft
                Me.RadioTopLeft.Checked = True
        End Select

        ' A change to Checked raises CheckedChanged, and the handler above then runs EPunktAn and
        ' rewrites AutoAlign.
        Me.CheckBoxAutoDock.Checked = Me.FormTabAttributes.AutoAlign
        Me.CheckBoxAutoDock.Text = myParent.NLS.GetNLString("FormMainTab1.AutoDock")                ' "Autoalign dimensions"

        ' If the box was already unchecked, no event fires, so the offset boxes for the stored
        ' corner are enabled here explicitly.
        If Me.FormTabAttributes.AutoAlign = False Then
            ' set cursor to previously defined place
            Me.EPunktAn(Me.FormTabAttributes.SelectPos)
        End If

        ' tab 2
        Me.TabControl1.TabPages(1).Text = myParent.NLS.GetNLString("FormMainTab2.TabText")            ' 2. Table
        Me.Label2.Text = myParent.NLS.GetNLString("FormMainTab2.Font")
        Me.Label3.Text = myParent.NLS.GetNLString("FormMainTab2.FontHeight")
        Me.Label6.Text = myParent.NLS.GetNLString("FormMainTab2.LineWidth")
        Me.GroupBox1.Text = myParent.NLS.GetNLString("FormMainTab2.GroupTable") 'Table

        ' Installed font names are loaded only on the first call; the text is then set from
        ' Schriftart on every call.
        If Me.cboFont.Items.Count <= 0 Then
            ' initial fill combo box with font names


            Dim objInstalledFonts As New System.Drawing.Text.InstalledFontCollection

            For Each Family As FontFamily In objInstalledFonts.Families
                Me.cboFont.Items.Add(Family.Name)
            Next
        End If
        Me.cboFont.Text = Me.FormTabAttributes.Schriftart


        ' Fills the line-width list and forces LineWidth into its accepted range before showing
        ' it.
        Linienbreite()

        Me.RadioHeaderTop.Checked = Me.FormTabAttributes.ColumnHeaderAtTop
        ' The two header radios are always set to opposite states, so one of them is always
        ' checked.
        Me.RadioHeaderBottom.Checked = Not (Me.RadioHeaderTop.Checked)
        Me.RadioHeaderTop.Text = myParent.NLS.GetNLString("FormMainTab2.RadioTop")                 '"Top"
        Me.RadioHeaderBottom.Text = myParent.NLS.GetNLString("FormMainTab2.RadioBottom")           '"Bottom"
        Me.GroupHeaderPosition.Text = myParent.NLS.GetNLString("FormMainTab2.GroupHeaderPosition")    '"Header Position"

        ' tab 3
        Me.TabControl1.TabPages(2).Text = myParent.NLS.GetNLString("FormMainTab3.TabText") '"3. Columns"
        Me.LblCol1.Text = myParent.NLS.GetNLString("FormMainTab3.ColClass")               '"Class"
        Me.LblCol2.Text = myParent.NLS.GetNLString("FormMainTab3.ColTolerance")           '"Tolerance"
        Me.LblCol3.Text = myParent.NLS.GetNLString("FormMainTab3.ColMax")                 '"Upper"
        Me.LblCol4.Text = myParent.NLS.GetNLString("FormMainTab3.ColMin")                 '"Lower"
        Me.LblCol5.Text = myParent.NLS.GetNLString("FormMainTab3.ColLimits")              '"Limit dims"

        Me.LblWidth.Text = myParent.NLS.GetNLString("FormMainTab3.ColWidth")              '"Width"
        Me.LblAlign.Text = myParent.NLS.GetNLString("FormMainTab3.ColAlign")              '"Alignment"
        Me.lblDecimals.Text = myParent.NLS.GetNLString("FormMainTab3.ColDecimals")        '"Decimals"
        Me.CheckBoxSortDirection.Text = myParent.NLS.GetNLString("FormMainTab3.CheckBoxSortAscending") '"Sort ascending"
        Me.CheckBoxSortDirection.Checked = FormTabAttributes.SortAscending

        Me.ChkUseSEDispValue.Text = Me.MyTCommandInfo.Parent.NLS.GetNLString("FormMainTab3.UseSEDisplayValue")
        Me.ChkUseSEDispValue.Checked = FormTabAttributes.UseSEValueDisplay

        ' The index order is 0 left, 1 center, 2 right, so each HAlign value below must be 0 to 2;
        ' WinForms throws ArgumentOutOfRangeException for any other SelectedIndex.
        AlignCaptions = New String(2) {}
        AlignCaptions(0) = Me.MyTCommandInfo.Parent.NLS.GetNLString("FormMainTab3.ColAlignLeft")
        AlignCaptions(2) = Me.MyTCommandInfo.Parent.NLS.GetNLString("FormMainTab3.ColAlignRight")
        AlignCaptions(1) = Me.MyTCommandInfo.Parent.NLS.GetNLString("FormMainTab3.ColAlignCenter")

        ' AddComboBoxItems fills a combo only while it is empty, so the captions from the first
        ' call are kept on later calls.
        AddComboBoxItems(CboAlign1, AlignCaptions)
        CboAlign1.SelectedIndex = Me.FormTabAttributes.HAlignMass
        AddComboBoxItems(CboAlign2, AlignCaptions)
        CboAlign2.SelectedIndex = Me.FormTabAttributes.HAlignAbmass
        AddComboBoxItems(CboAlign3, AlignCaptions)
        CboAlign3.SelectedIndex = Me.FormTabAttributes.HAlignHoechstmass
        AddComboBoxItems(CboAlign4, AlignCaptions)
        CboAlign4.SelectedIndex = Me.FormTabAttributes.HAlignMindestmass
        AddComboBoxItems(CboAlign5, AlignCaptions)
        CboAlign5.SelectedIndex = Me.FormTabAttributes.HAlignGrenzmass

        ' The list index equals the number of decimal places: index 0 shows "1" (no decimals) and
        ' index 3 shows "0,123". The Runden values must therefore be 0 to 7.
        DecimalCaptions = {"1", "0,1", "0,12", "0,123", "0,1234", "0,12345", "0,123456", "0,1234567"}
        Me.CboDecimalsValue.Width = 100
        AddComboBoxItems(Me.CboDecimalsValue, DecimalCaptions)
        Me.CboDecimalsValue.SelectedIndex = Me.FormTabAttributes.RundenMass

        Me.CboDecimalsTol.Width = 100
        AddComboBoxItems(Me.CboDecimalsTol, DecimalCaptions)
        Me.CboDecimalsTol.SelectedIndex = Me.FormTabAttributes.RundenToleranz

        Me.CboDecimalsUpper.Width = 100
        AddComboBoxItems(Me.CboDecimalsUpper, DecimalCaptions)
        Me.CboDecimalsUpper.SelectedIndex = Me.FormTabAttributes.RundenGrenze

        Me.TxtDecimalsLower.Width = 100
        Me.TxtDecimalsLimits.Width = 100

        ' The lower and limit decimal boxes only mirror the text chosen for the upper value and
        ' get no setting of their own here.
        Me.TxtDecimalsLower.Text = Me.CboDecimalsUpper.Text
        Me.TxtDecimalsLimits.Text = Me.CboDecimalsUpper.Text

        Me.ButtonOK.Text = myParent.NLS.GetNLString("FormMain.ButtonOK")
        Me.ButtonAbort.Text = myParent.NLS.GetNLString("FormMain.ButtonAbort")


        ' Die Werte formatiert im Textfeld darstellen
        Me.TextBoxTextHeight.Text = SE_TolTabelle.FormatLength(Me.FormTabAttributes.Schriftgrad)
        Me.TextBoxBottomL.Text = SE_TolTabelle.FormatLength(Me.FormTabAttributes.BottomL)
        Me.TextBoxLeftB.Text = SE_TolTabelle.FormatLength(Me.FormTabAttributes.LeftB)
        Me.TextBoxLeftT.Text = SE_TolTabelle.FormatLength(Me.FormTabAttributes.LeftT)
        Me.TextBoxTopL.Text = SE_TolTabelle.FormatLength(Me.FormTabAttributes.TopL)
        Me.TextBoxTopR.Text = SE_TolTabelle.FormatLength(Me.FormTabAttributes.TopR)
        Me.TextBoxRightT.Text = SE_TolTabelle.FormatLength(Me.FormTabAttributes.RightT)
        Me.TextBoxRightB.Text = SE_TolTabelle.FormatLength(Me.FormTabAttributes.RightB)
        Me.TextBoxBottomR.Text = SE_TolTabelle.FormatLength(Me.FormTabAttributes.BottomR)

        Me.TextBoxColumn1.Text = SE_TolTabelle.FormatLength(Me.FormTabAttributes.BreiteMass)
        Me.TextBoxColumn2.Text = SE_TolTabelle.FormatLength(Me.FormTabAttributes.BreiteAbmass)
        Me.TextBoxColumn3.Text = SE_TolTabelle.FormatLength(Me.FormTabAttributes.BreiteHoechstmass)
        Me.TextBoxColumn4.Text = SE_TolTabelle.FormatLength(Me.FormTabAttributes.BreiteMindestmass)
        Me.TextBoxColumn5.Text = SE_TolTabelle.FormatLength(Me.FormTabAttributes.BreiteGrenzmass)


        ' Width minus client width is the border overhead, so the client area ends 3 pixels past
        ' ButtonAbort. Example: Right 400, Width 416, client 400 gives 400 + 3 + 16 = 419.
        Me.Width = Me.ButtonAbort.Right + 3 + (Me.Width - Me.ClientRectangle.Width)
        Me.Height = Me.ButtonAbort.Bottom + 3 + (Me.Height - Me.ClientRectangle.Height)


        ' TabellenForm is used directly as an index into the five ToolBarDD captions, so it must
        ' be 0 to 4.
        Me.CboColMode.SelectedIndex = Me.FormTabAttributes.TabellenForm


        myParent = Nothing

        'Show information of Draft document
        LblSheetInfo.Text = SE_TolTabelle.GetDraftInfo(MyTCommandInfo)

        ' Form is ready to use
        Me.initialized = True

        Me.UpdateAlleFelderBreite()

    End Sub

    ''' <summary>
    ''' Items are added only when the combo is empty, so repeated initialization never duplicates
    ''' entries.
    ''' </summary>
    Private Sub AddComboBoxItems(ByVal combo As ComboBox, ByVal items() As String)
        If combo.Items.Count <= 0 Then
            combo.Items.AddRange(items)
        End If
    End Sub


    ''' <summary>
    ''' löscht evtl. unbenutzte Tabellen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeTable()

        ' TableOnSheet is cached on SE_TolTabelle from the current sheet, and the delete button is
        ' enabled only when a table exists.
        SE_TolTabelle.TableOnSheet = SE_TolTabelle.SheetHasPMTable(SE_TolTabelle.CurrentSheet)

        ' setzt "Tabelle löschen/ausblenden" nur ein, wenn es auch etwas auszublenden gibt.
        Me.TBBDelete.Enabled = SE_TolTabelle.TableOnSheet

    End Sub

    ''' <summary>
    ''' Hides all five preview pictures and shows the one for TabellenForm; the column labels used
    ''' by that form turn green and the others gray. An unmatched value leaves every picture hidden
    ''' and the label colours unchanged.
    ''' </summary>
    Public Sub UpdateFormPictures()
        Me.Label5.Text = Me.CboColMode.Text

        Me.PictureBox4.Visible = False '1 Toleranz
        Me.PictureBox5.Visible = False  '2 Grenzmass
        Me.PictureBox6.Visible = False '3 Toleranz+Grenzmass
        Me.PictureBox7.Visible = False '4 Toleranz+Ober+Unter
        Me.PictureBox8.Visible = False '5 Ober+Unter

        Select Case Me.FormTabAttributes.TabellenForm
            Case TolTableProperties.TableForm.Tolerances
                Me.PictureBox4.Visible = True
                Me.LblCol1.ForeColor = Color.Green
                Me.LblCol2.ForeColor = Color.Green
                Me.LblCol3.ForeColor = Color.Gray
                Me.LblCol4.ForeColor = Color.Gray
                Me.LblCol5.ForeColor = Color.Gray
            Case TolTableProperties.TableForm.Limits
                Me.PictureBox5.Visible = True
                Me.LblCol1.ForeColor = Color.Green
                Me.LblCol2.ForeColor = Color.Gray
                Me.LblCol3.ForeColor = Color.Gray
                Me.LblCol4.ForeColor = Color.Gray
                Me.LblCol5.ForeColor = Color.Green

            Case TolTableProperties.TableForm.TolerancesLimits
                Me.PictureBox6.Visible = True
                Me.LblCol1.ForeColor = Color.Green
                Me.LblCol2.ForeColor = Color.Green
                Me.LblCol3.ForeColor = Color.Gray
                Me.LblCol4.ForeColor = Color.Gray
                Me.LblCol5.ForeColor = Color.Green

            Case TolTableProperties.TableForm.ToleranceUpperLower
                Me.PictureBox7.Visible = True
                Me.LblCol1.ForeColor = Color.Green
                Me.LblCol2.ForeColor = Color.Green
                Me.LblCol3.ForeColor = Color.Green
                Me.LblCol4.ForeColor = Color.Green
                Me.LblCol5.ForeColor = Color.Gray
            Case TolTableProperties.TableForm.UpperLower
                Me.PictureBox8.Visible = True
                Me.LblCol1.ForeColor = Color.Green
                Me.LblCol2.ForeColor = Color.Gray
                Me.LblCol3.ForeColor = Color.Green
                Me.LblCol4.ForeColor = Color.Green
                Me.LblCol5.ForeColor = Color.Gray

        End Select
    End Sub


    ''' <summary>
    ''' Überprüft die Eingabe einer Textbox, ob es ein giltiger Maßwert ist.
    ''' </summary>
    ''' <param name="textBox"></param>
    ''' <param name="attributesValue"></param>
    ''' <remarks></remarks>
    Private Sub CheckTextBox(ByVal textBox As System.Windows.Forms.TextBox, ByRef attributesValue As Double)
        ' Zero is accepted as an offset, while a negative result from ParseLength counts as
        ' invalid.
        Dim newValue As Double
        newValue = SE_TolTabelle.ParseLength(textBox.Text)
        If newValue >= 0 Then
            textBox.Text = SE_TolTabelle.FormatLength(newValue)
            ' Because of the ByRef argument, the caller's attribute receives the parsed value.
            attributesValue = newValue
        Else
            ' ungültige Zahl
            MessageBox.Show(Me.MyTCommandInfo.Parent.NLS.GetNLString("FormMain.InvalidNumber"), "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            textBox.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Text height must be strictly positive, unlike the offsets, which also accept zero.
    ''' </summary>
    Private Sub CheckTextBoxTextHeight()
        Dim newValue As Double
        newValue = SE_TolTabelle.ParseLength(Me.TextBoxTextHeight.Text)
        If newValue > 0 Then
            Me.TextBoxTextHeight.Text = SE_TolTabelle.FormatLength(newValue)
            Me.FormTabAttributes.Schriftgrad = newValue
            ' The row height is derived again from the updated attributes. Column widths are then
            ' checked once more, because CorrectColWidth receives the attributes that now hold the
            ' new height.
            Me.FormTabAttributes.LineHeight = SE_TolTabelle.CorrectRowHeight(Me.FormTabAttributes)
            Me.UpdateAlleFelderBreite()
        Else
            ' ungültige Zahl
            MessageBox.Show(Me.MyTCommandInfo.Parent.NLS.GetNLString("FormMain.InvalidNumber"), "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            TextBoxTextHeight.Focus()
        End If
    End Sub


    ''' <summary>
    ''' The column index 0 to 4 selects both the header passed to CorrectColWidth and the Breite
    ''' attribute to store. The box then shows the corrected width, not the typed one.
    ''' </summary>
    Private Sub CheckTextBoxColumn(ByVal textBox As System.Windows.Forms.TextBox, ByVal column As Integer)
        Dim newWidth As Double
        Dim checkedWidth As Double
        newWidth = SE_TolTabelle.ParseLength(textBox.Text)
        If newWidth > 0 Then
            checkedWidth = SE_TolTabelle.CorrectColWidth(Me.FormTabAttributes, SE_TolTabelle.TextHeaders(column), newWidth)
            textBox.Text = SE_TolTabelle.FormatLength(checkedWidth)
            Select Case column
                Case 0
                    Me.FormTabAttributes.BreiteMass = checkedWidth
                Case 1
                    Me.FormTabAttributes.BreiteAbmass = checkedWidth
                Case 2
                    Me.FormTabAttributes.BreiteHoechstmass = checkedWidth
                Case 3
                    Me.FormTabAttributes.BreiteMindestmass = checkedWidth
                Case 4
                    Me.FormTabAttributes.BreiteGrenzmass = checkedWidth
            End Select
        Else
            ' ungültige Zahl
            MessageBox.Show(Me.MyTCommandInfo.Parent.NLS.GetNLString("FormMain.InvalidNumber"), "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            textBox.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The eight offsets are checked first and the text height last, so its column-width check runs
    ''' after the offsets are stored.
    ''' </summary>
    Public Sub CheckFormTextBoxes()
        ' get the attribute data
        CheckTextBox(Me.TextBoxBottomL, Me.FormTabAttributes.BottomL)
        CheckTextBox(Me.TextBoxLeftB, Me.FormTabAttributes.LeftB)
        CheckTextBox(Me.TextBoxLeftT, Me.FormTabAttributes.LeftT)
        CheckTextBox(Me.TextBoxTopL, Me.FormTabAttributes.TopL)
        CheckTextBox(Me.TextBoxTopR, Me.FormTabAttributes.TopR)
        CheckTextBox(Me.TextBoxRightT, Me.FormTabAttributes.RightT)
        CheckTextBox(Me.TextBoxRightB, Me.FormTabAttributes.RightB)
        CheckTextBox(Me.TextBoxBottomR, Me.FormTabAttributes.BottomR)

        CheckTextBoxTextHeight()
    End Sub

    ''' <summary>
    ''' This guard keeps the column checks from running during InitializeForm before the column
    ''' boxes are filled, where they would parse empty text and show warnings.
    ''' </summary>
    Public Sub UpdateAlleFelderBreite()

        'Only run when formload is ready
        If Me.initialized Then
            ' get the attribute data
            CheckTextBoxColumn(Me.TextBoxColumn1, 0)
            CheckTextBoxColumn(Me.TextBoxColumn2, 1)
            CheckTextBoxColumn(Me.TextBoxColumn3, 2)
            CheckTextBoxColumn(Me.TextBoxColumn4, 3)
            CheckTextBoxColumn(Me.TextBoxColumn5, 4)
        End If

    End Sub
    ''' <summary>
    ''' The list of nine standard widths is built only once. The check below then applies to the
    ''' stored value on every call.
    ''' </summary>
    Public Sub Linienbreite()
        If Me.cboLineWidth.Items.Count <= 0 Then
            Me.cboLineWidth.Items.Add(SE_TolTabelle.FormatLength(0.00013))
            Me.cboLineWidth.Items.Add(SE_TolTabelle.FormatLength(0.00018))
            Me.cboLineWidth.Items.Add(SE_TolTabelle.FormatLength(0.00025))
            Me.cboLineWidth.Items.Add(SE_TolTabelle.FormatLength(0.00035))
            Me.cboLineWidth.Items.Add(SE_TolTabelle.FormatLength(0.0005))
            Me.cboLineWidth.Items.Add(SE_TolTabelle.FormatLength(0.0007))
            Me.cboLineWidth.Items.Add(SE_TolTabelle.FormatLength(0.001))
            Me.cboLineWidth.Items.Add(SE_TolTabelle.FormatLength(0.0014))
            Me.cboLineWidth.Items.Add(SE_TolTabelle.FormatLength(0.002))
        End If

        ' Values outside the range (0, 0.02] are reset to 0.0005, which is the fifth standard
        ' entry, so the combo always shows a listed value in that case.
        If Me.FormTabAttributes.LineWidth <= 0 Or Me.FormTabAttributes.LineWidth > 0.02 Then
            Me.FormTabAttributes.LineWidth = 0.0005
        End If
        Me.cboLineWidth.Text = SE_TolTabelle.FormatLength(Me.FormTabAttributes.LineWidth)
    End Sub

    ''' <summary>
    ''' Disables all eight offset boxes, then enables only the two next to the chosen corner and
    ''' focuses one of them. A position matching no case leaves all eight disabled.
    ''' </summary>
    Public Sub EPunktAn(ByVal tblPos As TolTableProperties.TablePosition)

        Me.TextBoxBottomL.Enabled = False
        Me.TextBoxLeftB.Enabled = False
        Me.TextBoxLeftT.Enabled = False
        Me.TextBoxTopL.Enabled = False
        Me.TextBoxTopR.Enabled = False
        Me.TextBoxRightT.Enabled = False
        Me.TextBoxRightB.Enabled = False
        Me.TextBoxBottomR.Enabled = False

        Select Case tblPos
            Case TolTableProperties.TablePosition.BottomLeft
                Me.TextBoxLeftB.Enabled = True
                Me.TextBoxBottomL.Enabled = True
                ' Focus is set on a box that is already enabled, so it can take the input.
                Me.TextBoxBottomL.Focus()
            Case TolTableProperties.TablePosition.TopLeft
                Me.TextBoxLeftT.Enabled = True
                Me.TextBoxLeftT.Focus()
                Me.TextBoxTopL.Enabled = True

            Case TolTableProperties.TablePosition.TopRight
                Me.TextBoxTopR.Enabled = True
                Me.TextBoxTopR.Focus()
                Me.TextBoxRightT.Enabled = True

            Case TolTableProperties.TablePosition.BottomRight
                Me.TextBoxRightB.Enabled = True
                Me.TextBoxBottomR.Enabled = True
                Me.TextBoxRightB.Focus()
        End Select
    End Sub

End Class
