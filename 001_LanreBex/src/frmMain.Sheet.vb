' Part of the main form that sizes a sheet preview panel by orientation, draws or removes the
' table on the active Solid Edge sheet, and passes mouse clicks to the command's step handler.
' UpdateSheet locks the UI and screen updates, then calls SE_TolTabelle to either draw on a
' prepared layer or delete the table. It keeps the table flags in step with that work, then
' unlocks the UI and refreshes the window. The sort checkbox writes into FormTabAttributes, which
' is passed to PasTab_Zeichnen when drawing.
#Region " Imports "
Imports System.Runtime.InteropServices
Imports LanreBex.SE_TolTabelle
Imports SolidEdgeFramework
Imports LanreBex.SolidEdgeFramework_Support
Imports LanreBex.Geometry
#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Private member declarations"

#End Region

#Region " Public functions and subs "

    Public Sub BlattInfoAnzeigen(ByVal SheetSizeOption As String)
        ' Even codes from 0 to 46 select the tall layout and odd codes from 1 to 47 the wide one;
        ' for example "8" is tall and "9" is wide. "-1", "-2" and any other value leave the panel
        ' unchanged.
        Select Case SheetSizeOption
            Case "22"
                PaperTall()
            Case "23"
                PaperWide()
            Case "24"
                PaperTall()
            Case "25"
                PaperWide()
            Case "12"
                PaperTall()
            Case "13"
                PaperWide()
            Case "14"
                PaperTall()
            Case "15"
                PaperWide()
            Case "16"
                PaperTall()
            Case "17"
                PaperWide()
            Case "18"
                PaperTall()
            Case "19"
                PaperWide()
            Case "20"
                PaperTall()
            Case "21"
                PaperWide()
            Case "8"
                PaperTall()
            Case "9"
                PaperWide()
            Case "4"
                PaperTall()
            Case "5"
                PaperWide()
            Case "0"
                PaperTall()
            Case "1"
                PaperWide()
            Case "2"
                PaperTall()
            Case "3"
                PaperWide()
            Case "10"
                PaperTall()
            Case "11"
                PaperWide()
            Case "6"
                PaperTall()
            Case "7"
                PaperWide()
            Case "36"
                PaperTall()
            Case "37"
                PaperWide()
            Case "34"
                PaperTall()
            Case "35"
                PaperWide()
            Case "32"
                PaperTall()
            Case "33"
                PaperWide()
            Case "30"
                PaperTall()
            Case "31"
                PaperWide()
            Case "28"
                PaperTall()
            Case "29"
                PaperWide()
            Case "26"
                PaperTall()
            Case "27"
                PaperWide()
            Case "40"
                PaperTall()
            Case "41"
                PaperWide()
            Case "38"
                PaperTall()
            Case "39"
                PaperWide()
            Case "42"
                PaperTall()
            Case "43"
                PaperWide()
            Case "44"
                PaperTall()
            Case "45"
                PaperWide()
            Case "46"
                PaperTall()
            Case "47"
                PaperWide()
            Case "-1"

            Case "-2"

        End Select
    End Sub

    ''' <summary>
    ''' PaperTall and PaperWide place the panel at the same spot, swap 110 and 149 between width and
    ''' height, and then centre the label; the label's own size must already be final for the
    ''' centring to hold.
    ''' </summary>
    Public Sub PaperTall()
        Panel1.Top = 152
        Panel1.Left = 271
        Panel1.Width = 110
        Panel1.Height = 149
        LblSheetInfo.Top = (Panel1.Height / 2) - (LblSheetInfo.Height / 2)
        LblSheetInfo.Left = (Panel1.Width / 2) - (LblSheetInfo.Width / 2)
    End Sub

    Public Sub PaperWide()
        Panel1.Top = 152
        Panel1.Left = 271
        Panel1.Width = 149
        Panel1.Height = 110
        LblSheetInfo.Top = (Panel1.Height / 2) - (LblSheetInfo.Height / 2)
        LblSheetInfo.Left = (Panel1.Width / 2) - (LblSheetInfo.Width / 2)
    End Sub

    Public Sub UpdateSheet(ByVal DeleteTable As Boolean)
        ' Screen updating, the toolbar, the tab control and the OK button stay disabled for the
        ' whole operation, so no other change can start while the sheet is being modified.
        MyTCommandInfo.Parent.SEApplication.ScreenUpdating = False
        Me.ToolBar1.Enabled = False
        Me.TabControl1.Enabled = False
        Me.ButtonOK.Enabled = False

        If DeleteTable Then
            ' Deleting also clears the working attributes and both flags, and disables the delete
            ' button because no table remains.
            SE_TolTabelle.PasTab_Delete(ProgressBar1)
            SE_TolTabelle.ClearWorkingPassTabAttributes()
            Me.TBBDelete.Enabled = False
            SE_TolTabelle.TableOnSheet = False
            SE_TolTabelle.NewTableGenerated = False
        Else
            ' SetupLayer and RestoreOldLayer wrap the drawing, so the table goes onto its own
            ' layer and the previously active layer is reinstated afterwards.
            SE_TolTabelle.SetupLayer()

            SE_TolTabelle.PasTab_Zeichnen(FormTabAttributes, FormTabAttributes.Filter, _
                                        ProgressBar1, MyTCommandInfo.Parent.NLS)

            SE_TolTabelle.RestoreOldLayer()
            Me.TBBDelete.Enabled = True
            ' NewTableGenerated is set only when no table existed before this draw; redrawing an
            ' existing table leaves the flag as it was.
            If Not SE_TolTabelle.TableOnSheet Then
                SE_TolTabelle.NewTableGenerated = True
            End If
            SE_TolTabelle.TableOnSheet = True
        End If

        ' Screen updating is turned back on before update(), so the repaint shows the result.
        MyTCommandInfo.Parent.SEApplication.ScreenUpdating = True
        MyTCommandInfo.Parent.SEApplication.ActiveWindow.update()
        Me.ToolBar1.Enabled = True
        Me.TabControl1.Enabled = True
        Me.ButtonOK.Enabled = True
    End Sub

#End Region

#Region " Eventhandlers "
    Private Sub ResetToolbar()
        Me.TBBAllDims.Pushed = False
        Me.TBBTolDims.Pushed = False
        Me.TBBLimitDims.Pushed = False
    End Sub

    Private Sub Mouse_MouseClick(ByVal sButton As Short, _
                                 ByVal sShift As Short, _
                                 ByVal dX As Double, _
                                 ByVal dY As Double, _
                                 ByVal dZ As Double, _
                                 ByVal pWindowDispatch As Object, _
                                 ByVal lKeyPointType As Integer, _
                                 ByVal pGraphicDispatch As Object)
        Dim StepsResult As CommandSteps.CommandStepsResult

        StepsResult = MyTCommandInfo.ToolSteps.DoStepMouseClick(sButton, _
                                                                sShift, _
                                                                dX, dY, dZ, _
                                                                lKeyPointType, _
                                                                pGraphicDispatch)

        ' Only AbortCommand ends the running command; any other step result leaves it active.
        If StepsResult = CommandSteps.CommandStepsResult.AbortCommand Then
            MyTCommandInfo.Parent.CurrentCommand.TerminateCommand()
        End If
    End Sub

    Private Sub CheckBoxSortDirection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSortDirection.CheckedChanged
        ' FormTabAttributes may not exist yet when the checkbox changes, so the sort direction is
        ' applied only once it does.
        If FormTabAttributes IsNot Nothing Then
            FormTabAttributes.SortAscending = Me.CheckBoxSortDirection.Checked
        End If
    End Sub

#End Region

End Class
