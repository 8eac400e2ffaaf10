' Event handlers for a dialog that edits the settings of a tolerance table on a drawing sheet. The
' working set of settings is FormTabAttributes, taken from the command step's TabAttributes when
' the form loads and each time it is shown. Almost every control handler writes its value into
' that working set. Toolbar buttons and the OK and Abort buttons then redraw the sheet through
' UpdateSheet or save the settings. OK and Abort also store the window position, hide the form and
' end the command through TerminateCommand. Text boxes are checked on Leave only when Modified,
' and Enter or Tab moves focus along fixed chains of controls.
Imports VALRETIA.Framework.IO
Imports SolidEdgeFramework
Imports SolidEdgeFrameWork.Constants
Imports SolidEdgeFrameWork.Structures
Imports SolidEdgeFrameWork.SolidEdgeFrameWorkSupport
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Imports Microsoft.Win32
Imports VALRETIA.Framework
Imports LanreBex.TolTableProperties
Imports LanreBex.ClsOptions


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Page defaults"

    ''' <summary>
    ''' Command context the form reads everything from: localized strings (Parent.NLS), options, the
    ''' host application and the ToolSteps object holding the saved table settings. It must be set
    ''' before the first Show, because Load dereferences it at once.
    ''' </summary>
    Friend Property MyTCommandInfo As VALRETIA.Framework.ToolCommandInfo


    ''' <summary>
    ''' Runs once per form instance and sets the title, the pin button and the window mode from the
    ''' stored options; refilling the fields on each showing is left to VisibleChanged.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' gängiger Text holen
        Dim MSG_ID As Integer
        ' GetNLString reports the lookup outcome through MSG_ID; a positive value is treated as a
        ' failed lookup, and the fixed fallback title below replaces the returned text.
        Me.Text = MyTCommandInfo.Parent.NLS.GetNLString("Cmd1.CmdText", MSG_ID)
        If MSG_ID > 0 Then
            Me.Text = "Passmaßtabelle"
        End If

        'save properties for undo
        '--------------------------------
        FormTabAttributes = CType(MyTCommandInfo.ToolSteps, Command1Steps).TabAttributes.ShallowCopy
        '--------------------------------

        MyTCommandInfo.DialogFloating = MyTCommandInfo.Parent.Options.Form1Attributes.SettingsFormFloating

        ' The pin button mirrors DialogFloating from the options: image 1 with the WindowBind
        ' tooltip means floating, image 0 with WindowUnBind means docked, the same mapping
        ' WindowFloat_Click uses.
        WindowFloat.Checked = MyTCommandInfo.DialogFloating
        ' Without this the strip would not show the pin button's tooltip text set just below.
        MenuStrip1.ShowItemToolTips = True
        If WindowFloat.Checked = True Then
            WindowFloat.Image = ImagesPin.Images(1)
            WindowFloat.ToolTipText = MyTCommandInfo.Parent.NLS.GetNLString("ToolTips.WindowBind", MSG_ID)
            WindowFloat.BackColor = System.Drawing.Color.White
        Else
            WindowFloat.Image = ImagesPin.Images(0)
            WindowFloat.ToolTipText = MyTCommandInfo.Parent.NLS.GetNLString("ToolTips.WindowUnBind", MSG_ID)
            WindowFloat.BackColor = System.Drawing.Color.White
        End If

        Dim objOptions As ClsOptions = MyTCommandInfo.Parent.Options
        ' Applies the window mode with the stored left and top; the third argument is False here,
        ' while the pin click passes True.
        ToolBase.SetFormMode(Me, MyTCommandInfo.Parent.SEApplication, False, MyTCommandInfo.DialogFloating, objOptions.Form1Attributes.SettingsFormLeft, objOptions.Form1Attributes.SettingsFormTop)
        ' Clears only the local reference; the options object is still reached through
        ' MyTCommandInfo.Parent.
        objOptions = Nothing

    End Sub

    ''' <summary>
    ''' Load runs only at the first Show, but the form is hidden and shown again on every start of
    ''' the command, so each showing fills it from the current sheet's attributes. initialized is
    ''' cleared first, so the column boxes of the last showing are not read back while filling.
    ''' </summary>
    Private Sub frmMain_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Hide in OK and Abort also raises VisibleChanged; returning early stops a hidden form
        ' from reloading FormTabAttributes and reinitializing.
        If Not Me.Visible Then Return
        FormTabAttributes = CType(MyTCommandInfo.ToolSteps, Command1Steps).TabAttributes.ShallowCopy
        initialized = False
        ' Controls are filled by InitializeForm before InitializeTable runs, and both read the
        ' FormTabAttributes just taken from the step.
        InitializeForm(MyTCommandInfo)
        InitializeTable()
    End Sub

    Private Sub frmMain_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.LostFocus


    End Sub

    Private Sub frmMain_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.TextChanged


    End Sub

    Private Sub TabControl1_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.EnabledChanged


        ' The cursor follows ToolBar1's enabled state whenever the tab control's enabled state
        ' changes: a wait cursor while the toolbar is disabled, the default one otherwise.
        If ToolBar1.Enabled = False Then
            Me.Cursor = Cursors.WaitCursor
        Else
            Me.Cursor = Cursors.Default
        End If

    End Sub


#End Region

#Region "Window Pin Level Button"


    ''' <summary>
    ''' Toggles between floating and docked: the button's Checked state is taken as the new mode,
    ''' shown on the button, stored in the options and applied at once at the stored position.
    ''' </summary>
    Private Sub WindowFloat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindowFloat.Click
        Dim currentProperties As Form1Properties
        currentProperties = MyTCommandInfo.Parent.Options.Form1Attributes


        ' Falls Fenster fixiert und andocken aufgerufen wird
        ' in einer Allgemeinen Prozedur abgebildet, die aufgerufen wird
        Dim MSG_ID As Integer

        ' DialogFloating must be updated first, because the line storing the mode and the
        ' SetFormMode call both read it.
        MyTCommandInfo.DialogFloating = WindowFloat.Checked


        If WindowFloat.Checked = True Then
            WindowFloat.Image = ImagesPin.Images(1)
            WindowFloat.ToolTipText = MyTCommandInfo.Parent.NLS.GetNLString("ToolTips.WindowBind", MSG_ID)
            WindowFloat.BackColor = System.Drawing.Color.White
        Else
            WindowFloat.Image = ImagesPin.Images(0)
            WindowFloat.ToolTipText = MyTCommandInfo.Parent.NLS.GetNLString("ToolTips.WindowUnBind", MSG_ID)
            WindowFloat.BackColor = System.Drawing.Color.White
        End If
        ' Records the new mode in SettingsFormFloating; Load reads that field from Form1Attributes
        ' to set DialogFloating on the next start.
        currentProperties.SettingsFormFloating = MyTCommandInfo.DialogFloating

        ToolBase.SetFormMode(Me, MyTCommandInfo.Parent.SEApplication, True, MyTCommandInfo.DialogFloating, currentProperties.SettingsFormLeft, currentProperties.SettingsFormTop)

        currentProperties = Nothing

    End Sub
#End Region

#Region "Tab-Control"

    Private Sub CboColMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboColMode.SelectedIndexChanged

        ' SelectedIndex is cast straight to TableForm, so the combo's item order must match the
        ' enum's values. The pictures are updated before the text boxes are rechecked for the new
        ' table form.
        FormTabAttributes.TabellenForm = CType(CboColMode.SelectedIndex, TableForm)

        UpdateFormPictures()

        CheckFormTextBoxes()

    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        ' On a tab switch focus goes to the tab's first field. On tab 0 the box for the checked
        ' corner is rechecked and focused, so with RadioTopRight checked TextBoxTopR is checked
        ' against TopR. Tab 1 focuses the text height and tab 2 the first column box; other
        ' indices do nothing.
        Select Case TabControl1.SelectedIndex
            Case 0
                If RadioBottomLeft.Checked Then
                    CheckTextBox(TextBoxBottomL, FormTabAttributes.BottomL)
                    TextBoxBottomL.Focus()
                ElseIf RadioTopLeft.Checked Then
                    CheckTextBox(TextBoxLeftT, FormTabAttributes.LeftT)
                    TextBoxLeftT.Focus()
                ElseIf RadioTopRight.Checked Then
                    CheckTextBox(TextBoxTopR, FormTabAttributes.TopR)
                    TextBoxTopR.Focus()
                ElseIf RadioBottomRight.Checked Then
                    CheckTextBox(TextBoxRightB, FormTabAttributes.RightB)
                    TextBoxRightB.Focus()
                End If
            Case 1
                TextBoxTextHeight.Focus()
            Case 2
                TextBoxColumn1.Focus()
        End Select
    End Sub
#End Region

#Region "ToolBar"

    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        ' Tag is compared with the numbers 1 to 7; any other tag does nothing. Tags 1 to 3 act as
        ' one exclusive group: ResetToolbar runs first, then only the clicked button is left
        ' pushed and its filter is stored.
        Select Case e.Button.Tag
            Case 1
                ResetToolbar()
                TBBAllDims.Pushed = True
                FormTabAttributes.Filter = TolTableProperties.DimFilterConstants.TolerancesAndClasses


            Case 2

                ResetToolbar()
                TBBTolDims.Pushed = True

                ' The button named TBBTolDims sets the OnlyClasses filter, and TBBLimitDims at tag
                ' 3 sets OnlyTolerances.
                FormTabAttributes.Filter = TolTableProperties.DimFilterConstants.OnlyClasses

            Case 3
                ResetToolbar()
                TBBLimitDims.Pushed = True
                FormTabAttributes.Filter = TolTableProperties.DimFilterConstants.OnlyTolerances

            Case 4
                ' The text boxes are checked before the sheet is redrawn from FormTabAttributes.
                CheckFormTextBoxes()
                Me.Visible = True
                ' TableDeleted is set before UpdateSheet runs; OK_Click reads it later to decide
                ' whether to write the table.
                SE_TolTabelle.TableDeleted = False


                UpdateSheet(False)

            Case 5

                CheckFormTextBoxes()
                Me.Visible = True
                ' Tag 5 marks the table as deleted and calls UpdateSheet with True, the same
                ' argument Abort uses to undo a newly generated table.
                SE_TolTabelle.TableDeleted = True


                UpdateSheet(True)


            Case 6

                ' Saves the working set through SE_TolTabelle with True as the second argument;
                ' OK_Click saves with False.
                SE_TolTabelle.SavePassTabAttributes(FormTabAttributes, True)


            Case 7


                ' Stores the working set as the options' TolTableAttributes, then persists
                ' FormTabAttributes with private scope.
                MyTCommandInfo.Parent.Options.TolTableAttributes = FormTabAttributes.ShallowCopy
                MyTCommandInfo.Parent.Options.SaveOptionsByObjectProperties(FormTabAttributes, ClsOptions.OptionEntry.OptionScope.PrivateOption)
        End Select

    End Sub
#End Region

#Region "Buttons OK / Abort"
    Private Sub Abort_Click(sender As System.Object, e As System.EventArgs) Handles ButtonAbort.Click
        ' Abort undoes the session's changes on the sheet. A table generated in this session is
        ' handled with UpdateSheet(True). A table that was already there is redrawn with
        ' UpdateSheet(False) after reloading the step's attributes. With neither flag set the
        ' sheet is left alone.
        If SE_TolTabelle.NewTableGenerated = True Then
            UpdateSheet(True)
        ElseIf SE_TolTabelle.TableOnSheet = True Then
            FormTabAttributes = CType(MyTCommandInfo.ToolSteps, Command1Steps).TabAttributes.ShallowCopy()
            UpdateSheet(False)
        End If

        ToolBase.GetCurrentLocation(Me, MyTCommandInfo.DialogFloating, MyTCommandInfo.Parent.Options.Form1Attributes.SettingsFormLeft, MyTCommandInfo.Parent.Options.Form1Attributes.SettingsFormTop)

        ' Hide comes before TerminateCommand, and VisibleChanged returns early on hiding, so the
        ' form's fields are not refilled on the way out.
        Me.Hide()
        MyTCommandInfo.Parent.TerminateCommand()
    End Sub


    'Neue Tabelle: wenn vorher keine gezeichnet => Bereich löschen
    '              wenn Tabelle gelöscht vorher => wieder herstellen
    '              wenn Tabelle vorhanden vorher => in Bereich neu zeichnen

    'OK Button

    Private Sub OK_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOK.Click

        ' Or evaluates both flags, and the table is written and saved unless it is off the sheet
        ' and marked deleted. With TableOnSheet False and TableDeleted False (no tag 5 click), the
        ' table is still written.
        If SE_TolTabelle.TableOnSheet = True Or SE_TolTabelle.TableDeleted <> True Then
            UpdateSheet(False)
            SE_TolTabelle.SavePassTabAttributes(FormTabAttributes, False)
        End If
        ' The window position is read into the options before Hide, so the next start uses it.
        ToolBase.GetCurrentLocation(Me, MyTCommandInfo.DialogFloating, MyTCommandInfo.Parent.Options.Form1Attributes.SettingsFormLeft, MyTCommandInfo.Parent.Options.Form1Attributes.SettingsFormTop)

        Me.Hide()
        MyTCommandInfo.Parent.TerminateCommand()
    End Sub

#End Region

#Region "Main SUbs"

    Private Sub RadioButtonCorner_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        RadioTopRight.CheckedChanged, RadioTopLeft.CheckedChanged, RadioBottomLeft.CheckedChanged, RadioBottomRight.CheckedChanged



        ' handles all four of these sends the selected corner of the table
        If RadioBottomLeft.Checked Then
            FormTabAttributes.SelectPos = TolTableProperties.TablePosition.BottomLeft
        ElseIf RadioTopLeft.Checked Then
            FormTabAttributes.SelectPos = TolTableProperties.TablePosition.TopLeft
        ElseIf RadioTopRight.Checked Then
            FormTabAttributes.SelectPos = TolTableProperties.TablePosition.TopRight
        ElseIf RadioBottomRight.Checked Then
            FormTabAttributes.SelectPos = TolTableProperties.TablePosition.BottomRight
        End If
        ' The corner point marked by EPunktAn is only updated when AutoAlign is off.
        If Not (FormTabAttributes.AutoAlign) Then
            EPunktAn(FormTabAttributes.SelectPos)
        End If

    End Sub

    Private Sub ChkUseSEDispValue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkUseSEDispValue.CheckedChanged

        FormTabAttributes.UseSEValueDisplay = ChkUseSEDispValue.Checked

    End Sub

    Private Sub RadioHeaderTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioHeaderTop.CheckedChanged
        ' The header flag is taken straight from RadioHeaderTop, so leaving it for the other
        ' header radio stores False.
        If RadioHeaderTop.Checked Then
            FormTabAttributes.ColumnHeaderAtTop = True
        Else
            FormTabAttributes.ColumnHeaderAtTop = False
        End If

    End Sub

#End Region

#Region "TextBOX-Activities"

#Region "Checking"
    Private Sub TextBoxBottomL_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxBottomL.Leave
        ' Each corner box is checked only if its text was edited; leaving an unedited box keeps
        ' the stored value without a new check.
        If TextBoxBottomL.Modified Then
            CheckTextBox(TextBoxBottomL, FormTabAttributes.BottomL)
        End If

    End Sub

    Private Sub TextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxTopR.KeyDown,
    TextBoxRightT.KeyDown, TextBoxTopL.KeyDown, TextBoxBottomL.KeyDown, TextBoxLeftB.KeyDown,
    TextBoxLeftT.KeyDown, TextBoxBottomR.KeyDown, TextBoxRightB.KeyDown


        ' The TypeOf guard keeps the CType below from failing for a sender that is not a TextBox.
        If TypeOf sender Is TextBox Then

            Dim TBSender As TextBox = CType(sender, TextBox)
            ' Enter or Tab puts focus back on the box that raised the event.
            If (e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Tab) Then TBSender.Focus()
        End If

    End Sub

    Private Sub TextBoxLeftB_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxLeftB.Leave
        If TextBoxLeftB.Modified Then


            CheckTextBox(TextBoxLeftB, FormTabAttributes.LeftB)
        End If

    End Sub

    Private Sub TextBoxLeftT_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxLeftT.Leave
        If TextBoxLeftT.Modified Then
            CheckTextBox(TextBoxLeftT, FormTabAttributes.LeftT)
        End If

    End Sub

    Private Sub TextBoxTopL_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxTopL.Leave
        If TextBoxTopL.Modified Then
            CheckTextBox(TextBoxTopL, FormTabAttributes.TopL)
        End If

    End Sub

    Private Sub TextBoxTopR_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxTopR.Leave
        If TextBoxTopR.Modified Then
            CheckTextBox(TextBoxTopR, FormTabAttributes.TopR)
        End If

    End Sub

    Private Sub TextBoxRightT_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxRightT.Leave
        If TextBoxRightT.Modified Then
            CheckTextBox(TextBoxRightT, FormTabAttributes.RightT)
        End If

    End Sub

    Private Sub TextBoxRightB_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxRightB.Leave
        If TextBoxRightB.Modified Then
            CheckTextBox(TextBoxRightB, FormTabAttributes.RightB)
        End If

    End Sub

    Private Sub TextBoxBottomR_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxBottomR.Leave
        If TextBoxBottomR.Modified Then
            CheckTextBox(TextBoxBottomR, FormTabAttributes.BottomR)
        End If

    End Sub

    Private Sub TextBoxTextHeight_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxTextHeight.Leave
        If TextBoxTextHeight.Modified Then
            ' The text height has its own check instead of CheckTextBox.
            CheckTextBoxTextHeight()
        End If
    End Sub

    Private Sub TextBoxTextHeight_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxTextHeight.KeyDown
        ' Enter and Tab move focus in a chain: TextBoxTextHeight to cboLineWidth, then cboFont,
        ' then back to TextBoxTextHeight.
        If (e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Tab) Then cboLineWidth.Focus()
    End Sub

    Private Sub TextBoxColumn1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxColumn1.Leave
        If TextBoxColumn1.Modified Then
            ' The column index passed is zero-based: TextBoxColumn1 is 0 and TextBoxColumn5 is 4.
            CheckTextBoxColumn(TextBoxColumn1, 0)
        End If
    End Sub
    Private Sub TextBoxColumn1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxColumn1.KeyDown
        ' The five column boxes form a ring: Enter or Tab moves to the next box, and
        ' TextBoxColumn5 returns to TextBoxColumn1.
        If (e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Tab) Then TextBoxColumn2.Focus()
    End Sub

    Private Sub TextBoxColumn2_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxColumn2.Leave
        If TextBoxColumn2.Modified Then
            CheckTextBoxColumn(TextBoxColumn2, 1)
        End If
    End Sub
    Private Sub TextBoxColumn2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxColumn2.KeyDown
        If (e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Tab) Then TextBoxColumn3.Focus()
    End Sub

    Private Sub TextBoxColumn3_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxColumn3.Leave
        If TextBoxColumn3.Modified Then
            CheckTextBoxColumn(TextBoxColumn3, 2)
        End If
    End Sub
    Private Sub TextBoxColumn3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxColumn3.KeyDown
        If (e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Tab) Then TextBoxColumn4.Focus()
    End Sub

    Private Sub TextBoxColumn4_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxColumn4.Leave
        If TextBoxColumn4.Modified Then
            CheckTextBoxColumn(TextBoxColumn4, 3)
        End If
    End Sub
    Private Sub TextBoxColumn4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxColumn4.KeyDown
        If (e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Tab) Then TextBoxColumn5.Focus()
    End Sub

    Private Sub TextBoxColumn5_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxColumn5.Leave
        If TextBoxColumn5.Modified Then
            CheckTextBoxColumn(TextBoxColumn5, 4)
        End If
    End Sub
    Private Sub TextBoxColumn5_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxColumn5.KeyDown
        If (e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Tab) Then TextBoxColumn1.Focus()
    End Sub
#End Region


#End Region

#Region "Tags A-Seite"

#Region "Schriftart/ & Größe"

    Private Sub cboFont_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFont.SelectedValueChanged
        ' The font name is stored as the selected item's text, and UpdateAlleFelderBreite is
        ' called after every font change.
        FormTabAttributes.Schriftart = CStr(cboFont.SelectedItem)
        UpdateAlleFelderBreite()

    End Sub

    Private Sub cboFont_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFont.Leave
        ' Typed text that is not in the list is dropped and the stored Schriftart is selected
        ' again. Matching text is selected as an item, which raises SelectedValueChanged and
        ' stores it when it differs.
        If Not cboFont.Items.Contains(cboFont.Text) Then
            cboFont.SelectedItem = FormTabAttributes.Schriftart
        Else
            cboFont.SelectedItem = cboFont.Text
        End If
    End Sub
    Private Sub cboFont_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboFont.KeyDown
        ' While the list is dropped down, Enter and Tab are left to the combo for picking an entry
        ' instead of moving focus.
        If cboFont.DroppedDown = False Then
            If (e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Tab) Then TextBoxTextHeight.Focus()
        End If
    End Sub

#End Region


#Region "Lines W"

    Private Sub cboLineWidth_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLineWidth.SelectedValueChanged

        Dim MSG_ID As Integer

        ' The entry's text is parsed by ParseLength, and only a result above zero is stored. Zero
        ' or a negative value shows the localized message and keeps the previous LineWidth.
        Dim dblValue As Double = SE_TolTabelle.ParseLength(cboLineWidth.SelectedItem.ToString)
        'Berpürfung der Zahl

        If (dblValue > 0) Then
            ' Datenübernahme
            FormTabAttributes.LineWidth = dblValue
        Else
            System.Windows.Forms.MessageBox.Show(
                MyTCommandInfo.Parent.NLS.GetNLString("FormMain.InvalidNumber", MSG_ID),
                "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            TextBoxBottomL.Focus()
        End If


    End Sub
    Private Sub cboLineWidth_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboLineWidth.KeyDown
        If (e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Tab) Then cboFont.Focus()
    End Sub

#End Region

#Region "Zelle Align"

    Private Sub CboAlign1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboAlign1.SelectedIndexChanged

        ' SelectedIndex is cast straight to SETextHzAlignment, so each of the five align combos
        ' must list its items in the enum's order.
        FormTabAttributes.HAlignMass = CType(CboAlign1.SelectedIndex, SETextHzAlignment)


    End Sub

    Private Sub CboAlign2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboAlign2.SelectedIndexChanged

        FormTabAttributes.HAlignAbmass = CType(CboAlign2.SelectedIndex, SETextHzAlignment)

    End Sub

    Private Sub CboAlign3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboAlign3.SelectedIndexChanged

        FormTabAttributes.HAlignHoechstmass = CType(CboAlign3.SelectedIndex, SETextHzAlignment)

    End Sub

    Private Sub CboAlign4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboAlign4.SelectedIndexChanged

        FormTabAttributes.HAlignMindestmass = CType(CboAlign4.SelectedIndex, SETextHzAlignment)

    End Sub

    Private Sub CboAlign5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboAlign5.SelectedIndexChanged

        FormTabAttributes.HAlignGrenzmass = CType(CboAlign5.SelectedIndex, SETextHzAlignment)

    End Sub

#End Region

#Region "Auf mm runden"

    Private Sub CboDecimalsValue_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboDecimalsValue.SelectedIndexChanged
        ' The selected index itself is stored as the rounding value, so the item order defines it:
        ' the third item stores 2.
        FormTabAttributes.RundenMass = CboDecimalsValue.SelectedIndex
    End Sub

    Private Sub CboDecimalsTol_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboDecimalsTol.SelectedIndexChanged
        FormTabAttributes.RundenToleranz = CboDecimalsTol.SelectedIndex
    End Sub

    Private Sub CboDecimalsLimit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboDecimalsUpper.SelectedIndexChanged
        ' The handler is attached to CboDecimalsUpper only. One value, RundenGrenze, serves all
        ' the limits, and the two text boxes copy the combo's text, so picking "3" shows "3" in
        ' both.
        FormTabAttributes.RundenGrenze = CboDecimalsUpper.SelectedIndex
        TxtDecimalsLower.Text = CboDecimalsUpper.Text
        TxtDecimalsLimits.Text = CboDecimalsUpper.Text
    End Sub

#End Region
#End Region

End Class
