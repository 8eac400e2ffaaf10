' Builds a fit and tolerance table out of text boxes on the active Solid Edge draft sheet, and
' stores the table settings as attributes on the sheet or its background. A caller runs
' InitObjects first, which captures the document, the sheet, its text boxes and its units and
' forces millimeters. SetupLayer then activates the dedicated table layer, PasTab_Zeichnen or
' PasTab_Delete does the work, and RestoreOldLayer and ReleaseObjects switch the layer and the
' distance unit back. PasTab_Zeichnen collects rows per toleranced dimension through
' BuildToleranceList and picks a start corner, either from user offsets or by searching the
' background for a drawing frame and free space. It then sorts the rows and writes header and data
' cells through ZeichneKopfzeile and ZeichneDatenZeile. Every step shares the module fields, so
' calls made out of this order meet unset references.
Imports System.Text
Imports System.Windows.Forms
Imports LanreBex.Geometry
Imports com = VALRETIA.SE.Common
Imports VALRETIA.GeneralFunctions

Module SE_TolTabelle

    ''' <summary>
    ''' Sheet taken from the document's active sheet in InitObjects. GetPMLayer, SetupLayer, the
    ''' table builders and GetDraftInfo all work on it, so it must be set before any of them runs;
    ''' switching sheets later does not change it until InitObjects runs again.
    ''' </summary>
    Friend CurrentSheet As SolidEdgeDraft.Sheet
    ''' <summary>
    ''' Column captions by index: 0 Passmaß, 1 Abmaß, 2 Höchstmaß, 3 Mindestmaß, 4 Grenzmaß. The
    ''' header writer and the width correction depend on this order. InitObjects overwrites every
    ''' entry with the translated text for Table.Header1 to Table.Header5, so these literals apply
    ''' only until the first InitObjects.
    ''' </summary>
    Friend TextHeaders As New List(Of String) From {"  Passmaß   ", " Abmaß ", " Höchstmaß ", " Mindestmaß ", " Grenzmaß "}
    ''' <summary>
    ''' Within this module the three flags are only ever reset to False, by InitObjects.
    ''' </summary>
    Friend TableOnSheet As Boolean = False
    Friend NewTableGenerated As Boolean = False
    Friend TableDeleted As Boolean = False

    ''' <summary>
    ''' Name of the layer that holds all table cells. GetPMLayer matches it regardless of case,
    ''' while ClearTable compares box layers against the found layer's actual name.
    ''' </summary>
    Private Const TABLE_LAYER_NAME As String = "Passmaß"
    ''' <summary>
    ''' Read from the parent's SolidEdgeMPack in InitObjects; BuildToleranceList passes True as the
    ''' tenth GetDimTolStrings3 argument of its first call when this is greater than 1.
    ''' </summary>
    Private _SEMP As Integer
    Private _UOMmm As SolidEdgeFramework.UnitsOfMeasure
    ''' <summary>
    ''' Distance unit the document had before InitObjects forced millimeters; ReleaseObjects writes
    ''' it back.
    ''' </summary>
    Private _UOMDraftDistanceUnit As Integer = 0
    Private _DraftDoc As SolidEdgeDraft.DraftDocument
    Private _Textboxes As SolidEdgeFrameworkSupport.TextBoxes
    ''' <summary>
    ''' Layer that was active before SetupLayer switched to the table layer; RestoreOldLayer
    ''' reactivates it.
    ''' </summary>
    Private _UsedLayer As SolidEdgeFramework.Layer
    ''' <summary>
    ''' Table layer found or created by SetupLayer, or looked up by PasTab_Delete. PasTab_Zeichnen
    ''' uses it without a Nothing check, so SetupLayer has to run before drawing.
    ''' </summary>
    Private _PMTableLayer As SolidEdgeFramework.Layer
    ''' <summary>
    ''' Receives the global class fit parameter by reference in InitObjects and is cleared right
    ''' after its text has been copied.
    ''' </summary>
    Private _ClassFitFile As Object = Nothing

    ''' <summary>
    ''' Fills the module fields from the active draft document and resets the flags; every other
    ''' member relies on it. Casting ActiveDocument to DraftDocument throws when the active document
    ''' is not a draft.
    ''' </summary>
    Public Sub InitObjects(ByVal TCInfo As ToolCommandInfo)
        _DraftDoc = CType(TCInfo.Parent.SEApplication.ActiveDocument, SolidEdgeDraft.DraftDocument)
        _SEMP = TCInfo.Parent.SolidEdgeMPack
        ' Fixed to the sheet active at this moment; the attribute methods below instead read
        ' _DraftDoc.ActiveSheet each time they run.
        CurrentSheet = _DraftDoc.ActiveSheet
        _UOMmm = _DraftDoc.UnitsOfMeasure

        'SE_ClassesFile auslesen und in SE_Dimensions speichern
        TCInfo.Parent.SEApplication.GetGlobalParameter(SolidEdgeFramework.ApplicationGlobalConstants.seApplicationGlobalClassFit, _ClassFitFile)
        ' The value is stored in SE_Dimensions as text before any GetDimTolStrings3 call made by
        ' this module.
        SE_Dimensions.SE_ClassesFile = CStr(_ClassFitFile)
        _ClassFitFile = Nothing

        ' The current unit is remembered before it is changed so ReleaseObjects can restore it;
        ' from here on FormatLength and ParseLength work with millimeter text.
        _UOMDraftDistanceUnit = _UOMmm.Item(SolidEdgeConstants.UnitTypeConstants.igDistanceUnit).Units
        ' Written only when it differs, so a document already set to millimeters is left
        ' untouched.
        If _UOMmm.Item(SolidEdgeConstants.UnitTypeConstants.igDistanceUnit).Units <> SolidEdgeFramework.DistanceUnitConstants.igMillimeters Then
            _UOMmm.Item(SolidEdgeConstants.UnitTypeConstants.igDistanceUnit).Units = SolidEdgeFramework.DistanceUnitConstants.igMillimeters
        End If
        ' Text box collection of the captured sheet; all table cells, the measuring box of
        ' GetMinimumTextBoxSize and ClearTable use it.
        _Textboxes = CType(CurrentSheet.TextBoxes, SolidEdgeFrameworkSupport.TextBoxes)

        'Übersetzungen
        For i As Integer = 0 To TextHeaders.Count - 1
            Dim iHelp As Integer
            TextHeaders(i) = TCInfo.Parent.NLS.GetNLString("Table.Header" & (i + 1).ToString, iHelp)
        Next
        TableOnSheet = False
        NewTableGenerated = False
        TableDeleted = False
    End Sub

    ''' <summary>
    ''' Counterpart of InitObjects. Restoring the unit reads and writes through _UOMmm, so it has to
    ''' happen before _UOMmm is handed to ToolBase.ReleaseCOM.
    ''' </summary>
    Public Sub ReleaseObjects()
        ToolBase.ReleaseCOM(_Textboxes)
        _Textboxes = Nothing
        If _UOMmm.Item(SolidEdgeConstants.UnitTypeConstants.igDistanceUnit).Units <> _UOMDraftDistanceUnit Then
            _UOMmm.Item(SolidEdgeConstants.UnitTypeConstants.igDistanceUnit).Units = _UOMDraftDistanceUnit
        End If
        ToolBase.ReleaseCOM(_UOMmm)
        ToolBase.ReleaseCOM(CurrentSheet)
        _DraftDoc = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only for sheets in the working section, so background sheets never qualify for
    ''' a table. A Nothing sheet, or any exception while reading the section, yields False; the
    ''' section reference is handed to ReleaseCOM in every case.
    ''' </summary>
    Public Function SheetAllowedForPMTable(ByVal ThisSheet As SolidEdgeDraft.Sheet) As Boolean
        Dim oSecction As SolidEdgeDraft.Section = Nothing
        If ThisSheet Is Nothing Then Return False
        Dim Ergebnis As Boolean = False
        Try
            oSecction = ThisSheet.Section
            Ergebnis = (oSecction.Type = SolidEdgeDraft.SheetSectionTypeConstants.igWorkingSection)
        Catch ex As Exception
            ' Fehler, Nichts tun, Fkt gibt Falsch zurück
        Finally
            ToolBase.ReleaseCOM(oSecction)
        End Try
        Return Ergebnis
    End Function

    ''' <summary>
    ''' True only when the sheet may carry a table and its Passmaß layer exists and is not empty. A
    ''' missing layer, a background sheet or an exception all give False.
    ''' </summary>
    Public Function SheetHasPMTable(ByVal ThisSheet As SolidEdgeDraft.Sheet) As Boolean
        Dim pmt_Layer As SolidEdgeFramework.Layer
        Dim Ergebnis As Boolean = False
        pmt_Layer = Nothing
        Try
            If SheetAllowedForPMTable(ThisSheet) Then
                pmt_Layer = GetPMLayer(ThisSheet)
                If pmt_Layer IsNot Nothing Then
                    Ergebnis = (Not pmt_Layer.IsEmpty)
                Else
                    Ergebnis = False
                End If
            End If
        Catch ex As Exception
            'Fehler, Nichts tun
        Finally
            ToolBase.ReleaseCOM(pmt_Layer)
        End Try
        Return Ergebnis
    End Function


    ''' <summary>
    ''' Finds the table layer on CurrentSheet or adds it, remembers the active layer and activates
    ''' the table layer, so text boxes created afterwards land on it where ClearTable can find them
    ''' again. Both branches return TABLE_LAYER_NAME. Locatable is switched off so the cells cannot
    ''' be located in the sheet. RestoreOldLayer undoes the activation and has to follow.
    ''' </summary>
    Public Function SetupLayer() As String
        Dim SElayers As SolidEdgeFramework.Layers
        Dim Ergebnis As String = ""
        _PMTableLayer = GetPMLayer()
        SElayers = CurrentSheet.Layers

        _UsedLayer = SElayers.ActiveLayer
        If _PMTableLayer IsNot Nothing Then
            _PMTableLayer.Activate()
            Ergebnis = TABLE_LAYER_NAME
        Else
            _PMTableLayer = SElayers.Add(TABLE_LAYER_NAME)
            _PMTableLayer.Activate()
            Ergebnis = TABLE_LAYER_NAME
        End If
        _PMTableLayer.Locatable = False
        ToolBase.ReleaseCOM(SElayers)
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Undoes SetupLayer: it shows the table layer again, keeps it unlocatable and reactivates the
    ''' layer saved in _UsedLayer. It does nothing while _PMTableLayer is Nothing, so once it has
    ''' cleared the fields a repeated call has no effect.
    ''' </summary>
    Public Sub RestoreOldLayer()
        If _PMTableLayer IsNot Nothing Then
            'Neu anzeigen
            _PMTableLayer.Show = False
            _PMTableLayer.Show = True
            _PMTableLayer.Locatable = False
            _UsedLayer.Activate()
            _UsedLayer.Show = True
            ToolBase.ReleaseCOM(_UsedLayer)
            ToolBase.ReleaseCOM(_PMTableLayer)
            _UsedLayer = Nothing
            _PMTableLayer = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Looks up the table layer on the given sheet, or on CurrentSheet when none is passed, by
    ''' comparing lower-cased names, so a layer named "PASSMAß" also matches. Returns the first
    ''' match in the 1-based collection, or Nothing when there is no match or no layer at all.
    ''' </summary>
    Private Function GetPMLayer(Optional ByVal ThisSheet As SolidEdgeDraft.Sheet = Nothing) As SolidEdgeFramework.Layer
        Dim Layer As SolidEdgeFramework.Layer = Nothing
        Dim TableLayer1 As String
        Dim LayerIdx As Integer
        Dim SElayers As SolidEdgeFramework.Layers = If(ThisSheet, CurrentSheet).Layers

        If SElayers.Count > 0 Then
            TableLayer1 = LCase(TABLE_LAYER_NAME)
            For LayerIdx = 1 To SElayers.Count
                If LCase(SElayers.Item(LayerIdx).Name) = TableLayer1 Then
                    Layer = SElayers.Item(LayerIdx)
                    Exit For
                End If
            Next
        End If
        ToolBase.ReleaseCOM(SElayers)
        Return Layer
    End Function

    ''' <summary>
    ''' Where GetSavedPassTabAttributes found stored attributes: nowhere, on the active working
    ''' sheet, or on a background sheet, which is either the working sheet's background or the
    ''' active sheet itself when that is a background.
    ''' </summary>
    Public Enum PasTabSaveLocation
        NotFound
        OnSheet
        OnBackgroundSheet
    End Enum

    ''' <summary>
    ''' Removes the table: hides the layer, deletes its cells through ClearTable and then deletes
    ''' the layer itself. ProgrBar is used without a Nothing check here, so callers must pass a bar.
    ''' Without a table layer nothing else happens. A failing layer delete is swallowed and leaves
    ''' _PMTableLayer set.
    ''' </summary>
    Public Sub PasTab_Delete(ByRef ProgrBar As ProgressBar)
        ProgrBar.Value = 0
        ' The layer is looked up afresh on CurrentSheet; SetupLayer is not needed before deleting.
        _PMTableLayer = GetPMLayer()
        If _PMTableLayer IsNot Nothing Then
            _PMTableLayer.Show = False
            ' Cells go before the layer because ClearTable reads the layer's name and emptiness,
            ' which needs the layer to still exist.
            ClearTable(_Textboxes, _PMTableLayer)
            Try
                _PMTableLayer.Delete()
                _PMTableLayer = Nothing
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' sucht nach PasTabAttributten und gibt das Ergebnis zurück 
    ''' </summary>
    Public Function GetSavedPassTabAttributes(ByRef SaveLocation As PasTabSaveLocation) As TolTableProperties
        ' For a working sheet, attributes on the sheet itself win, and only then the visible
        ' background is tried; an active background sheet reads its own attributes. An exception
        ' ends the search with whatever was set so far. Finally hands all three references to
        ' ReleaseCOM, on the early Return paths too.
        Dim NewPasTabAttr As TolTableProperties
        Dim oSheet As SolidEdgeDraft.Sheet = Nothing
        Dim oBgSheet As SolidEdgeDraft.Sheet = Nothing
        Dim oSection As SolidEdgeDraft.Section = Nothing

        'Defaultwert
        NewPasTabAttr = Nothing
        SaveLocation = PasTabSaveLocation.NotFound
        ' No active sheet: returns Nothing with SaveLocation NotFound.
        If _DraftDoc.ActiveSheet IsNot Nothing Then
            oSheet = _DraftDoc.ActiveSheet
            Try
                oSection = oSheet.Section
                ' Section types other than working and background leave NotFound and Nothing.
                Select Case oSection.Type
                    Case SolidEdgeDraft.SheetSectionTypeConstants.igWorkingSection

                        'erst schauen ob die Attribute direkt im aktuellen Sheet gespeichert sind
                        If TolTableProperties.HasPasTabAttributes(oSheet) Then
                            SaveLocation = PasTabSaveLocation.OnSheet
                            NewPasTabAttr = TolTableProperties.ReadPasTabAttributes(oSheet)
                            Return NewPasTabAttr
                        End If


                        'Wenn keine Attribute im Sheet, dann vielleicht im Background gespeichert?
                        If oSheet.BackgroundVisible Then
                            oBgSheet = oSheet.Background
                            If oBgSheet IsNot Nothing Then
                                If TolTableProperties.HasPasTabAttributes(oBgSheet) Then
                                    SaveLocation = PasTabSaveLocation.OnBackgroundSheet
                                    NewPasTabAttr = TolTableProperties.ReadPasTabAttributes(oBgSheet)
                                    ' A Nothing read resets the location, so this branch never
                                    ' reports OnBackgroundSheet together with a Nothing result.
                                    If NewPasTabAttr Is Nothing Then
                                        SaveLocation = PasTabSaveLocation.NotFound
                                    End If
                                End If
                            End If
                        End If


                    Case SolidEdgeDraft.SheetSectionTypeConstants.igBackgroundSection
                        If TolTableProperties.HasPasTabAttributes(oSheet) Then
                            SaveLocation = PasTabSaveLocation.OnBackgroundSheet
                            NewPasTabAttr = TolTableProperties.ReadPasTabAttributes(oSheet)
                            Return NewPasTabAttr
                        End If
                End Select
            Catch ex As Exception
            Finally
                ToolBase.ReleaseCOM(oSection)
                ToolBase.ReleaseCOM(oSheet)
                ToolBase.ReleaseCOM(oBgSheet)
            End Try
        Else
            Return Nothing
        End If

        Return NewPasTabAttr
    End Function

    ''' <summary>
    ''' Speichert die aktuellen Passmaßtabellen-Attribute in das aktive Sheet bzw. den Background
    ''' </summary>
    Public Sub SavePassTabAttributes(ByVal PasTabAttr As TolTableProperties, ByVal SaveToBackground As Boolean)
        ' Mirrors GetSavedPassTabAttributes. On a working sheet the attributes go onto the sheet,
        ' or, with SaveToBackground, onto its visible background. If that background is hidden or
        ' missing, nothing is written and no error is raised. When the active sheet is itself a
        ' background, the flag is ignored and the attributes go onto it. Exceptions are swallowed.
        Dim oSheet As SolidEdgeDraft.Sheet = Nothing
        Dim oBgSheet As SolidEdgeDraft.Sheet = Nothing
        Dim oSection As SolidEdgeDraft.Section = Nothing

        ' No active sheet: nothing is saved.
        If _DraftDoc.ActiveSheet IsNot Nothing Then
            oSheet = _DraftDoc.ActiveSheet
            Try

                oSection = oSheet.Section
                'speichere an gewünschter Stelle die Attribute 
                Select Case oSection.Type
                    Case SolidEdgeDraft.SheetSectionTypeConstants.igWorkingSection
                        'falls auf Hintergrund soll, aber keiner da
                        If SaveToBackground = False Then
                            TolTableProperties.SavePasTabAttributes(oSheet, PasTabAttr)
                            Return
                        Else
                            If oSheet.BackgroundVisible Then
                                oBgSheet = oSheet.Background
                                If oBgSheet IsNot Nothing Then
                                    TolTableProperties.SavePasTabAttributes(oBgSheet, PasTabAttr)
                                End If
                            End If
                            Return
                        End If
                    Case SolidEdgeDraft.SheetSectionTypeConstants.igBackgroundSection
                        TolTableProperties.SavePasTabAttributes(oSheet, PasTabAttr)

                End Select
            Catch ex As Exception

            Finally
                ToolBase.ReleaseCOM(oSection)
                ToolBase.ReleaseCOM(oSheet)
                ToolBase.ReleaseCOM(oBgSheet)
            End Try
        Else
            Return
        End If
    End Sub

    ''' <summary>
    ''' löscht des Arbeitsattribute im aktiven Zeichnungsblatt
    ''' </summary>
    ''' <remarks>wird benötigt um die eigentliche Arbeitsversion an ein Model zu hängen</remarks>
    Public Sub ClearWorkingPassTabAttributes()
        ' Clears attributes only on a working-section sheet; background sheets keep theirs, and
        ' errors are swallowed.
        Dim oSheet As SolidEdgeDraft.Sheet = Nothing
        Dim oSection As SolidEdgeDraft.Section = Nothing
        If _DraftDoc.ActiveSheet IsNot Nothing Then
            oSheet = _DraftDoc.ActiveSheet
            Try
                oSection = oSheet.Section
                If oSection.Type = SolidEdgeDraft.SheetSectionTypeConstants.igWorkingSection Then
                    TolTableProperties.ClearPasTabAttributes(oSheet)
                End If
            Catch ex As Exception

            Finally
                ToolBase.ReleaseCOM(oSection)
                ToolBase.ReleaseCOM(oSheet)
            End Try
        Else
            Return
        End If
    End Sub

    ''' <summary>
    ''' Raises every column width to at least the measured width of its translated header, padded by
    ''' one space on each side; widths that are already larger stay. InitObjects must have run, for
    ''' the translated captions and for the text box collection used to measure.
    ''' </summary>
    Public Sub CorrectColWiths(ByVal PasTabAttr As TolTableProperties)
        PasTabAttr.BreiteMass = CorrectColWidth(PasTabAttr, TextHeaders(0), PasTabAttr.BreiteMass)
        PasTabAttr.BreiteAbmass = CorrectColWidth(PasTabAttr, TextHeaders(1), PasTabAttr.BreiteAbmass)
        PasTabAttr.BreiteHoechstmass = CorrectColWidth(PasTabAttr, TextHeaders(2), PasTabAttr.BreiteHoechstmass)
        PasTabAttr.BreiteMindestmass = CorrectColWidth(PasTabAttr, TextHeaders(3), PasTabAttr.BreiteMindestmass)
        PasTabAttr.BreiteGrenzmass = CorrectColWidth(PasTabAttr, TextHeaders(4), PasTabAttr.BreiteGrenzmass)
    End Sub

    ''' <summary>
    ''' Builds line-feed separated text: the background name (left out when reading it throws), a
    ''' translated Dimensions caption, then sheet height and width formatted through FormatLength in
    ''' the document units InitObjects set to millimeters.
    ''' </summary>
    Public Function GetDraftInfo(ByVal TCInfo As ToolCommandInfo) As String
        Dim iHelp As Integer
        Dim Ergebnis As String = ""
        Dim oSheetSetup As SolidEdgeDraft.SheetSetup = CurrentSheet.SheetSetup
        Try
            Ergebnis = CurrentSheet.Background.Name & Chr(10)
        Catch ex As Exception

        End Try
        Ergebnis &= TCInfo.Parent.NLS.GetNLString("FormMainTab1.Dimensions", iHelp)
        Ergebnis &= Chr(10) & TCInfo.Parent.NLS.GetNLString("FormMainTab1.SheetHeight", iHelp, FormatLength(oSheetSetup.SheetHeight))
        Ergebnis &= Chr(10) & TCInfo.Parent.NLS.GetNLString("FormMainTab1.SheetWidth", iHelp, FormatLength(oSheetSetup.SheetWidth))
        ToolBase.ReleaseCOM(oSheetSetup)
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Redraws the whole table. It clears the existing cells on the table layer, builds the row
    ''' list, picks the start corner, draws the header before or after the data rows and resets the
    ''' progress bar. It uses _Textboxes and _PMTableLayer without checks, so InitObjects and
    ''' SetupLayer must run first; ProgrBar may be Nothing.
    ''' </summary>
    Public Sub PasTab_Zeichnen(ByVal TabAttributes As TolTableProperties, ByVal DimFilter As SE_Dimensions.DimFilterSelection, ByRef ProgrBar As ProgressBar, ByVal CurNLS As NLS)
        Dim ToleranceList As New DimTolList
        Dim rowPosX As Double
        Dim rowPosY As Double
        Dim ResultCounter As Integer
        Dim oSheetSetup As SolidEdgeDraft.SheetSetup = CurrentSheet.SheetSetup
        If ProgrBar IsNot Nothing Then ProgrBar.Value = 0
        _PMTableLayer.Show = False  'Tabelle aktual so wird bisherige Tabelle auch ohne Dialog gelöscht
        ClearTable(_Textboxes, _PMTableLayer)
        ' Rows are built only after the old cells are gone, so the layer ends up holding just the
        ' new table.
        ResultCounter = BuildToleranceList(ToleranceList, TabAttributes, ProgrBar, CurNLS, DimFilter)
        Dim startPosX As Double
        Dim startPosY As Double
        Dim addPosX As Boolean
        Dim addPosY As Double
        ' Auto alignment takes the corner from the background frame. The size fed to it uses
        ' ResultCounter rows, which counts each dimension accepted in the first pass once; the
        ' header row and second shaft rows are not counted.
        If TabAttributes.AutoAlign Then
            Dim tblHeight As Double = 0
            Dim tblWidth As Double = 0
            GetTableHeightWidth(TabAttributes, ResultCounter, tblHeight, tblWidth)
            GetAutoDockPosition(TabAttributes, startPosX, startPosY, tblHeight, tblWidth)
            Select Case TabAttributes.SelectPos
                Case TolTableProperties.TablePosition.BottomLeft
                    ' addPosX says whether columns run right from the start X (True) or left from
                    ' it. addPosY is the step between rows: positive to stack upward from a bottom
                    ' anchor, negative to go down from a top anchor.
                    addPosX = True
                    addPosY = TabAttributes.LineHeight

                Case TolTableProperties.TablePosition.TopLeft
                    addPosX = True
                    addPosY = -TabAttributes.LineHeight
                    ' For top anchors GetAutoDockPosition returns the frame's top edge, and cells
                    ' are drawn upward from their Y, so the start drops one line: with a top edge
                    ' at 0.28 and LineHeight 0.008 the first row spans 0.272 to 0.28.
                    startPosY -= TabAttributes.LineHeight

                Case TolTableProperties.TablePosition.TopRight
                    addPosX = False
                    addPosY = -TabAttributes.LineHeight
                    startPosY -= TabAttributes.LineHeight

                Case TolTableProperties.TablePosition.BottomRight
                    addPosX = False
                    addPosY = TabAttributes.LineHeight
            End Select
        Else
            Select Case TabAttributes.SelectPos
                Case TolTableProperties.TablePosition.BottomLeft
                    startPosX = TabAttributes.LeftB
                    startPosY = TabAttributes.BottomL
                    addPosX = True
                    addPosY = TabAttributes.LineHeight

                Case TolTableProperties.TablePosition.TopLeft
                    startPosX = TabAttributes.LeftT
                    ' Manual top placement, e.g. sheet height 0.297, TopL 0.01 and LineHeight
                    ' 0.008 give 0.279, the bottom of a first row whose top lies 0.01 below the
                    ' sheet edge.
                    startPosY = oSheetSetup.SheetHeight - TabAttributes.TopL - TabAttributes.LineHeight
                    addPosX = True
                    addPosY = -TabAttributes.LineHeight

                Case TolTableProperties.TablePosition.TopRight
                    ' Right anchors store the table's right edge in startPosX; the row writers
                    ' subtract the column widths from it when addPosX is False.
                    startPosX = oSheetSetup.SheetWidth - TabAttributes.RightT
                    startPosY = oSheetSetup.SheetHeight - TabAttributes.TopR - TabAttributes.LineHeight
                    addPosX = False
                    addPosY = -TabAttributes.LineHeight

                Case TolTableProperties.TablePosition.BottomRight
                    startPosX = oSheetSetup.SheetWidth - TabAttributes.RightB
                    startPosY = TabAttributes.BottomR
                    addPosX = False
                    addPosY = TabAttributes.LineHeight
            End Select
        End If

        rowPosX = startPosX   'Startposition für die Zeilen übernehmen
        rowPosY = startPosY
        'Spalten Überschriften vor Daten setzen
        'Bedingung festlegen, dass Überschriftenreihe oben ist
        If (TabAttributes.ColumnHeaderAtTop _
                    And (TabAttributes.SelectPos = TolTableProperties.TablePosition.TopLeft _
                         Or TabAttributes.SelectPos = TolTableProperties.TablePosition.TopRight)) _
                Or ((TabAttributes.ColumnHeaderAtTop = False _
                    And (TabAttributes.SelectPos = TolTableProperties.TablePosition.BottomLeft _
                         Or TabAttributes.SelectPos = TolTableProperties.TablePosition.BottomRight))) Then
            ' Reached when the header belongs on the anchor side: header at top with a top anchor,
            ' or header at bottom with a bottom anchor, since the first drawn row sits at the
            ' anchor and later rows move away. For example, BottomLeft with ColumnHeaderAtTop
            ' False draws the header at the bottom and the rows above it.
            ZeichneKopfzeile(TabAttributes, rowPosX, rowPosY, addPosX, _Textboxes)
            rowPosY += addPosY
        End If
        If ProgrBar IsNot Nothing Then
            ' The bar switches from counting scanned dimensions to counting drawn rows.
            ProgrBar.Maximum = ToleranceList.TolList.Values.Count
            ProgrBar.Value = 0
        End If

        'Schlüssel aufbauen (irgendwas mit iNDex + Wert + Bindestrich + MasstabellenWert g6)
        'Item String(TolList.Values) MeinStringList.Item("01 - 10 g6")  = 3.14      - ACHTUNG Reihenfolge im Dict ist wichtig
        'erzeugt: [0] 01,5 g6  [1] 01,7 g6.... d.h alphabetisch aufsteigend
        'Das gibt Probleme wenn in den Zeichnungen VB2123 vorhanden und eingestellt ist
        '1-2.999 g6 wird für 01,5 oder 01,7 angezeigt
        '3-3.999 g6 wird für 03,5 oder 03,7 angezeigt....das ist ein allgemein 
        'Problem der Masstabellenauslese

        'Jetzt schreibt die Liste in die Tabelle

        Dim ToleranceListOrdered As IOrderedEnumerable(Of KeyValuePair(Of String, DimTolInfo))

        ' Rows are written from the anchor outward, so the sort flips with the anchor. From a top
        ' anchor, ascending keys run downward; from a bottom anchor, the descending order stacked
        ' upward shows the same top-to-bottom reading order. Keys are compared with the default
        ' string comparer of OrderBy.
        If TabAttributes.SortAscending Then
            'sort Ascending
            If TabAttributes.SelectPos = TolTableProperties.TablePosition.TopLeft _
            Or TabAttributes.SelectPos = TolTableProperties.TablePosition.TopRight Then

                ToleranceListOrdered = ToleranceList.TolList.OrderBy(Function(x) x.Key)
            Else

                ToleranceListOrdered = ToleranceList.TolList.OrderByDescending(Function(x) x.Key)
            End If
        Else
            'sort Descending
            If TabAttributes.SelectPos = TolTableProperties.TablePosition.TopLeft _
                Or TabAttributes.SelectPos = TolTableProperties.TablePosition.TopRight Then

                ToleranceListOrdered = ToleranceList.TolList.OrderByDescending(Function(x) x.Key)
            Else

                ToleranceListOrdered = ToleranceList.TolList.OrderBy(Function(x) x.Key)
            End If
        End If

        ' One row per list entry, drawn at rowPosY, after which rowPosY moves one step away from
        ' the anchor.
        For Each item As KeyValuePair(Of String, DimTolInfo) In ToleranceListOrdered
            If ProgrBar IsNot Nothing Then ProgrBar.Value += 1
            Dim dtInfo As DimTolInfo = item.Value
            ' The fit column joins display value and class with a space, e.g. "20 H7". Deviations
            ' and the limit column put the upper value above the lower one with a line feed, which
            ' TextHalbe fits at half font size; upper and lower dimension also fill the
            ' single-value Höchstmaß and Mindestmaß columns.
            ZeichneDatenZeile(TabAttributes, rowPosX, rowPosY, addPosX, dtInfo.DimDisplayValue & " " & dtInfo.TolClass, dtInfo.UpperTolerance & vbLf & dtInfo.LowerTolerance, _
                              dtInfo.UpperDim, dtInfo.LowerDim, dtInfo.UpperDim & vbLf & dtInfo.LowerDim, _Textboxes)
            dtInfo = Nothing
            rowPosY += addPosY
        Next

        'Spalten Überschriften nach Daten setzen
        If (TabAttributes.ColumnHeaderAtTop = False _
                    And (TabAttributes.SelectPos = TolTableProperties.TablePosition.TopLeft _
                         Or TabAttributes.SelectPos = TolTableProperties.TablePosition.TopRight)) _
                Or (TabAttributes.ColumnHeaderAtTop _
                    And (TabAttributes.SelectPos = TolTableProperties.TablePosition.BottomLeft _
                         Or TabAttributes.SelectPos = TolTableProperties.TablePosition.BottomRight)) Then
            ' The header comes after the data in the opposite cases, on the far side from the
            ' anchor; rowPosY has already moved past the last data row.
            ZeichneKopfzeile(TabAttributes, rowPosX, rowPosY, addPosX, _Textboxes)
        End If
        If ProgrBar IsNot Nothing Then ProgrBar.Value = 0
        ToolBase.ReleaseCOM(oSheetSetup)
        ToleranceList = Nothing

    End Sub

    ''' <summary>
    ''' Scans every dimension on CurrentSheet. Each one that GetDimTolStrings3 accepts under the
    ''' filter adds a DimTolInfo, plus a second one read in shaft mode when the first pass found a
    ''' fit class. Returns the count of first-pass hits only. Conversion messages are gathered and,
    ''' if any exist, shown through ToolBase.SetStatusBar. If the dimension collection cannot be
    ''' read, the count stays 0 and the list empty.
    ''' </summary>
    Private Function BuildToleranceList(ByVal _ToleranceList As DimTolList, ByVal TabAttributes As TolTableProperties, ByRef ProgrBar As ProgressBar, ByRef CurNLS As NLS, ByRef DimFilter As SE_Dimensions.DimFilterSelection) As Integer
        Dim ResultCounter As Integer = 0
        Dim _DimCount As Integer = 0
        Dim SEDimensions As SolidEdgeFrameworkSupport.Dimensions = Nothing
        Dim MPUpdate As Boolean = False

        Try
            SEDimensions = CType(CurrentSheet.Dimensions, SolidEdgeFrameworkSupport.Dimensions)
            _DimCount = SEDimensions.Count
        Catch ex As Exception
            _DimCount = 0
        End Try
        If ProgrBar IsNot Nothing Then ProgrBar.Maximum = _DimCount
        Dim iHelp As Integer
        ' Translated error text passed into every GetDimTolStrings3 call.
        Dim sConvError As String = CurNLS.GetNLString("MessageText.ConvertErrorDim", iHelp)


        Dim ConvertErrorString As New StringBuilder

        ' The dimension collection is 1-based; the bar value follows the loop index up to
        ' _DimCount.
        For x As Integer = 1 To _DimCount
            Dim oDim As SolidEdgeFrameworkSupport.Dimension = Nothing
            Dim sResult As String = ""
            Dim DimFound As Boolean
            Dim PasMerkmal As String
            Dim OAMerkmal As String
            Dim UAMerkmal As String
            If ProgrBar IsNot Nothing Then
                ProgrBar.Value = x
            End If
            Try
                oDim = SEDimensions.Item(x)
                Dim sDimDisplayValue As String = ""
                PasMerkmal = ""
                OAMerkmal = ""
                UAMerkmal = ""
                Dim sDimUp As String = ""
                Dim sDimLow As String = ""
                ' The two calls differ only in the tenth argument: True when _SEMP is above 1,
                ' False otherwise.
                If _SEMP > 1 Then
                    DimFound = SE_Dimensions.GetDimTolStrings3(oDim, _
                                     DimFilter, _
                                     SE_Dimensions.ToleranceClassReadMode.ReadTolOrHole, _
                                     sConvError, _
                                     TabAttributes.RundenMass, _
                                     TabAttributes.RundenToleranz, _
                                     TabAttributes.RundenGrenze, _
                                     sDimDisplayValue, _
                                     TabAttributes.UseSEValueDisplay, _
                                     True, _
                                     PasMerkmal, _
                                     OAMerkmal, _
                                     UAMerkmal, _
                                     sDimUp, _
                                     sDimLow, _
                                     sResult)
                Else
                    DimFound = SE_Dimensions.GetDimTolStrings3(oDim, _
                                    DimFilter, _
                                    SE_Dimensions.ToleranceClassReadMode.ReadTolOrHole, _
                                    sConvError, _
                                    TabAttributes.RundenMass, _
                                    TabAttributes.RundenToleranz, _
                                    TabAttributes.RundenGrenze, _
                                    sDimDisplayValue, _
                                    TabAttributes.UseSEValueDisplay, _
                                    False, _
                                    PasMerkmal, _
                                    OAMerkmal, _
                                    UAMerkmal, _
                                    sDimUp, _
                                    sDimLow, _
                                    sResult)
                End If
                ' The result "UPDATE" only sets a flag for an extra notice; any other non-empty
                ' result is kept as one error line.
                If sResult <> "" Then
                    If sResult = "UPDATE" Then
                        MPUpdate = True
                    Else
                        ConvertErrorString.AppendLine(sResult)
                    End If
                End If
                ' An entry is added for every accepted dimension, even when no fit class was
                ' found.
                If DimFound Then

                    ResultCounter += 1
                    Dim _dimTolInfo As New DimTolInfo()

                    '#####################
                    '### Masstoleranzen
                    '#####################
                    With _dimTolInfo
                        ' oDim.Value is kept next to the display text, but PasTab_Zeichnen orders
                        ' rows by list key, not by this value.
                        .DimValue = oDim.Value
                        .DimDisplayValue = sDimDisplayValue
                        .TolClass = PasMerkmal
                        .UpperTolerance = OAMerkmal
                        .LowerTolerance = UAMerkmal
                        .UpperDim = sDimUp
                        .LowerDim = sDimLow
                    End With
                    _ToleranceList.Add(_dimTolInfo)

                    '################################
                    '### Wellentoleranzen, falls vorhanden
                    '################################
                    'die gefundene Dimension kann eine Bohrung sein (dann wird der Berechnungsparameter in "DBOHRUNG" geändert und trotzdem liefert
                    'das Programm die Passung vom Kopf der Dimension -> Welle
                    If Not PasMerkmal = "" Then
                        ' The second pass runs only for dimensions with a fit class. It passes the
                        ' same variables again with ReadShaft and the tenth argument fixed to
                        ' True, whatever _SEMP is. A hit adds a separate entry, so one dimension
                        ' can produce two table rows.
                        If SE_Dimensions.GetDimTolStrings3(oDim, _
                                    DimFilter, _
                                     SE_Dimensions.ToleranceClassReadMode.ReadShaft, _
                                     sConvError, _
                                     TabAttributes.RundenMass, _
                                     TabAttributes.RundenToleranz, _
                                     TabAttributes.RundenGrenze, _
                                     sDimDisplayValue, _
                                     TabAttributes.UseSEValueDisplay, _
                                     True, _
                                     PasMerkmal, _
                                     OAMerkmal, _
                                     UAMerkmal, _
                                     sDimUp, _
                                     sDimLow, _
                                     sResult) Then

                            If sResult <> "" Then
                                ConvertErrorString.AppendLine(sResult)
                            End If

                            _dimTolInfo = New DimTolInfo()
                            '####################
                            '### WELLENTOLERANZEN
                            '####################
                            With _dimTolInfo
                                .DimValue = oDim.Value
                                .DimDisplayValue = sDimDisplayValue
                                .TolClass = PasMerkmal
                                .UpperTolerance = OAMerkmal
                                .LowerTolerance = UAMerkmal
                                .UpperDim = sDimUp
                                .LowerDim = sDimLow
                            End With

                            _ToleranceList.Add(_dimTolInfo)

                        End If
                    End If
                End If
                ' The dimension goes to ReleaseCOM on both the normal and the exception path; an
                ' exception skips only this dimension and the loop goes on.
                ToolBase.ReleaseCOM(oDim)
            Catch ex As Exception
                ToolBase.ReleaseCOM(oDim)
            End Try
        Next
        ' The update notice is inserted only when error lines exist as well. The general heading
        ' is inserted last so it ends up on top, followed by a blank line.
        If ConvertErrorString.Length > 0 Then
            If MPUpdate Then
                ConvertErrorString.Insert(0, CurNLS.GetNLString("MessageText.MPUpdate", iHelp) & vbCrLf)
            End If
            ConvertErrorString.Insert(0, CurNLS.GetNLString("MessageText.ConvertErrors", iHelp) & vbCrLf & vbCrLf)
            ToolBase.SetStatusBar(_DraftDoc.Application, ConvertErrorString.ToString)
        End If
        ToolBase.ReleaseCOM(SEDimensions)

        Return ResultCounter
    End Function

    ''' <summary>
    ''' Measures text with a temporary box at the origin that carries the given font, size, border
    ''' offset and text. The result is the box's width and height plus the border offset on both
    ''' sides, e.g. width 0.02 with BorderOffset 0.001 gives 0.022. The box is then deleted. On an
    ''' exception the ByRef sizes keep the values the caller passed in.
    ''' </summary>
    Public Sub GetMinimumTextBoxSize(ByVal TabAttributes As TolTableProperties, _
                                     ByVal TestText As String, _
                                     ByVal Schriftart As String, _
                                     ByVal Schriftgrad As Double, _
                                     ByRef BoxWidth As Double, _
                                     ByRef BoxHeight As Double)
        Dim oTextBox As SolidEdgeFrameworkSupport.TextBox = Nothing


        Try
            oTextBox = _Textboxes.Add(0.0, 0.0, 0.0)
            With oTextBox
                .Edit.Font = Schriftart
                .Edit.TextSize = Schriftgrad
                .BorderOffset = TabAttributes.RandOffset
                .Text = TestText
                .PlacementType = SolidEdgeFrameworkSupport.TextPlacementTypeConstants.igTextAlignLeft
                BoxWidth = .Width + (2 * .BorderOffset)
                BoxHeight = .Height + (2 * .BorderOffset)

            End With

            oTextBox.Delete()

        Catch ex As Exception

        Finally
            ToolBase.ReleaseCOM(oTextBox)
        End Try
    End Sub

    ''' <summary>
    ''' Pads the caption with one space on each side, measures it in the table font and returns the
    ''' larger of measured and current width, e.g. 0.025 measured against 0.02 stored returns 0.025.
    ''' If measuring fails, the measured width stays 0 and any non-negative current width is
    ''' returned unchanged.
    ''' </summary>
    Public Function CorrectColWidth(ByVal TabAttributes As TolTableProperties, ByVal TestText As String, ByVal TestValue As Double) As Double
        Dim TBoxHeight As Double
        Dim TBoxWidth As Double

        GetMinimumTextBoxSize(TabAttributes, " " & TestText & " ", _
                                TabAttributes.Schriftart, TabAttributes.Schriftgrad, TBoxWidth, TBoxHeight)
        If TBoxWidth > TestValue Then
            Return TBoxWidth
        Else
            Return TestValue
        End If

    End Function

    ''' <summary>
    ''' Height of the first header caption in the table font, including both border offsets, as
    ''' measured by GetMinimumTextBoxSize; 0 if measuring fails.
    ''' </summary>
    Public Function CorrectRowHeight(ByVal TabAttributes As TolTableProperties) As Double
        Dim TBoxHeight As Double
        Dim TBoxWidth As Double

        GetMinimumTextBoxSize(TabAttributes, TextHeaders(0), _
                                TabAttributes.Schriftart, TabAttributes.Schriftgrad, TBoxWidth, TBoxHeight)
        Return TBoxHeight
    End Function

    ''' <summary>
    ''' Formats an internal length through the document units, which InitObjects has switched to
    ''' millimeters; if that throws, the plain number text is returned without unit formatting.
    ''' </summary>
    Public Function FormatLength(ByVal Value As Double) As String
        'wandelt internen SEWert (Meter) in String um
        Try
            Return _UOMmm.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igDistanceUnit, Value).ToString
        Catch ex As Exception
            Return Value.ToString
        End Try

    End Function

    ''' <summary>
    ''' Inverse of FormatLength. When parsing throws, the function reaches its end without a Return
    ''' and yields 0, the default of Double.
    ''' </summary>
    Public Function ParseLength(ByVal Text As String) As Double
        'wandelt string zurück in Meterwert
        Try
            Return CDbl(_UOMmm.ParseUnit(SolidEdgeConstants.UnitTypeConstants.igDistanceUnit, Text))
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Looks among the given lines for the drawing frame of a sheet of the given size. It takes the
    ''' innermost long horizontal line in the lower half and in the upper half, and the innermost
    ''' long vertical line in the left half and in the right half. Returns Nothing unless all four
    ''' exist. Rejected lines go to ReleaseCOM at once, the kept ones after the rectangle has read
    ''' their ranges.
    ''' </summary>
    Public Function GetDrawingRect(ByVal lines As SolidEdgeFrameworkSupport.Lines2d, ByVal width As Double, ByVal height As Double) As MyRectangle
        Dim angle As Integer
        Dim line As SolidEdgeFrameworkSupport.Line2d

        ' A line must cover at least 80 percent of the sheet side: on a sheet 0.4 wide, horizontal
        ' lines shorter than 0.32 are ignored.
        Dim capture As Double = 0.8
        Dim startX As Double
        Dim startY As Double

        Dim horizontalLinesUp As New List(Of SolidEdgeFrameworkSupport.Line2d)
        Dim horizontalLinesDown As New List(Of SolidEdgeFrameworkSupport.Line2d)
        Dim verticalLinesLeft As New List(Of SolidEdgeFrameworkSupport.Line2d)
        Dim verticalLinesRight As New List(Of SolidEdgeFrameworkSupport.Line2d)
        Dim rect As MyRectangle
        ' Lines2d is 1-based.
        For lineNr As Integer = 1 To lines.Count
            line = lines.Item(lineNr)
            ' The radian angle becomes whole unsigned degrees, so −π/2 gives 90 and 179.6 degrees
            ' rounds to 180; anything not 0, 90, 180, 270 or 360 after rounding is skipped.
            angle = CInt(Math.Truncate(Math.Round(Math.Abs(line.Angle * 180 / Math.PI))))

            line.GetStartPoint(startX, startY)

            Select Case angle
                Case 0, 180, 360
                    If line.Length >= width * capture Then
                        ' Split by start point against the sheet middle: the Up list takes start Y
                        ' below half the height, the Down list the rest; the vertical lists split
                        ' at half the width in the same way.
                        If startY < height / 2 Then
                            horizontalLinesUp.Add(line)
                        Else
                            horizontalLinesDown.Add(line)
                        End If
                    Else
                        ToolBase.ReleaseCOM(line)
                    End If
                Case 90, 270
                    If line.Length >= height * capture Then
                        If startX < width / 2 Then
                            verticalLinesLeft.Add(line)
                        Else
                            verticalLinesRight.Add(line)
                        End If
                    Else
                        ToolBase.ReleaseCOM(line)
                    End If
                Case Else
                    ToolBase.ReleaseCOM(line)
            End Select

        Next
        ' Horizontal lists sort by start Y, vertical lists by start X, both ascending. The Last of
        ' the lower or left list and the First of the upper or right list are therefore the lines
        ' nearest the sheet middle, the inner frame edges.
        horizontalLinesUp.Sort(AddressOf CompareHorizontalList)
        horizontalLinesDown.Sort(AddressOf CompareHorizontalList)

        verticalLinesLeft.Sort(AddressOf CompareVerticalList)
        verticalLinesRight.Sort(AddressOf CompareVerticalList)

        rect = New MyRectangle()
        If horizontalLinesUp.Count > 0 Then
            rect.AddLine(horizontalLinesUp.Last)
            For Each item As SolidEdgeFrameworkSupport.Line2d In horizontalLinesUp
                ToolBase.ReleaseCOM(item)
            Next
        End If
        If horizontalLinesDown.Count > 0 Then
            rect.AddLine(horizontalLinesDown.First)
            For Each item As SolidEdgeFrameworkSupport.Line2d In horizontalLinesDown
                ToolBase.ReleaseCOM(item)
            Next
        End If

        If verticalLinesLeft.Count > 0 Then
            rect.AddLine(verticalLinesLeft.Last)
            For Each item As SolidEdgeFrameworkSupport.Line2d In verticalLinesLeft
                ToolBase.ReleaseCOM(item)
            Next
        End If
        If verticalLinesRight.Count > 0 Then
            rect.AddLine(verticalLinesRight.First)
            For Each item As SolidEdgeFrameworkSupport.Line2d In verticalLinesRight
                ToolBase.ReleaseCOM(item)
            Next
        End If

        ' The rectangle has already taken lines from the non-empty lists, but it is dropped when
        ' any side is missing.
        If horizontalLinesUp.Count = 0 Or horizontalLinesDown.Count = 0 Or verticalLinesLeft.Count = 0 Or verticalLinesRight.Count = 0 Then
            Return Nothing
        End If

        Return rect
    End Function

    ''' <summary>
    ''' Sort comparer for horizontal lines: compares start point Y only.
    ''' </summary>
    Private Function CompareHorizontalList(ByVal lineA As SolidEdgeFrameworkSupport.Line2d, ByVal lineB As SolidEdgeFrameworkSupport.Line2d) As Integer
        Dim startAX As Double
        Dim startAY As Double
        Dim startBX As Double
        Dim startBY As Double

        lineA.GetStartPoint(startAX, startAY)
        lineB.GetStartPoint(startBX, startBY)

        Return startAY.CompareTo(startBY)
    End Function

    ''' <summary>
    ''' Sort comparer for vertical lines: compares start point X only.
    ''' </summary>
    Private Function CompareVerticalList(ByVal lineA As SolidEdgeFrameworkSupport.Line2d, ByVal lineB As SolidEdgeFrameworkSupport.Line2d) As Integer
        Dim startAX As Double
        Dim startAY As Double
        Dim startBX As Double
        Dim startBY As Double

        lineA.GetStartPoint(startAX, startAY)
        lineB.GetStartPoint(startBX, startBY)

        Return startAX.CompareTo(startBX)
    End Function

    ''' <summary>
    ''' Width is the sum of the column widths the chosen table form shows, the same columns
    ''' ZeichneKopfzeile writes; height is LineHeight times count. Example: Tolerances with
    ''' BreiteMass 0.03 and BreiteAbmass 0.02 gives width 0.05, and 12 rows at 0.008 give height
    ''' 0.096. An unknown form leaves width as passed in.
    ''' </summary>
    Private Sub GetTableHeightWidth(ByVal properties As TolTableProperties, ByVal count As Double, ByRef height As Double, ByRef width As Double)

        Select Case properties.TabellenForm
            Case TolTableProperties.TableForm.Limits
                width = properties.BreiteMass + properties.BreiteGrenzmass
            Case TolTableProperties.TableForm.Tolerances
                width = properties.BreiteMass + properties.BreiteAbmass
            Case TolTableProperties.TableForm.TolerancesLimits
                width = properties.BreiteMass + properties.BreiteAbmass + properties.BreiteGrenzmass
            Case TolTableProperties.TableForm.ToleranceUpperLower
                width = properties.BreiteMass + properties.BreiteMindestmass + properties.BreiteHoechstmass + properties.BreiteAbmass
            Case TolTableProperties.TableForm.UpperLower
                width = properties.BreiteMass + properties.BreiteHoechstmass + properties.BreiteMindestmass
        End Select

        height = properties.LineHeight * count

    End Sub

    ''' <summary>
    ''' Finds the corner start point for auto alignment. With a visible background it looks for a
    ''' frame among the background's loose lines; if there are none, it tries each group's lines and
    ''' then block occurrences that nearly fill the sheet. Without a background or a frame, the
    ''' whole active sheet is the frame. The table rectangle sits in the chosen frame corner and is
    ''' shifted sideways past obstacles by GetStartPosition; only the X of that result is used.
    ''' </summary>
    Private Sub GetAutoDockPosition(ByVal properties As TolTableProperties, ByRef xStart As Double, ByRef yStart As Double, ByVal tblHeight As Double, ByVal tblWidth As Double)
        Dim SESheet As SolidEdgeDraft.Sheet = _DraftDoc.ActiveSheet
        Dim oBackground As SolidEdgeDraft.Sheet = Nothing
        Dim oSheetSetup As SolidEdgeDraft.SheetSetup = Nothing
        Dim oBackgroundLines As SolidEdgeFrameworkSupport.Lines2d = Nothing
        Dim oBlockOccurrences As SolidEdgeDraft.BlockOccurrences = Nothing

        Dim rectList As New List(Of MyRectangle)
        Dim rectDrawing As MyRectangle = Nothing
        Dim rectTable As MyRectangle
        Dim backgroundBlock As Integer = 0
        Dim backgroundHasMPdrawing As Boolean = False
        Dim backgroundGroup As Integer = 0
        Dim dockSelect As TolTableProperties.TablePosition = properties.SelectPos

        Dim autoAreas As SolidEdgeFrameworkSupport.TextBoxes = Nothing

        ' Without a visible background nothing is searched and the sheet edges act as the frame.
        If SESheet.BackgroundVisible Then
            oBackground = SESheet.Background
            oBackgroundLines = oBackground.Lines2d
            oSheetSetup = oBackground.SheetSetup

            ' check, ob eigene zeichnung auf dem sheet gefunden werden kann
            If oBackgroundLines.Count = 0 Then
                ToolBase.ReleaseCOM(oBackgroundLines)

                'suche nach gruppen und gib diese aus
                Dim oGroups As SolidEdgeFrameworkSupport.Groups = _
                    CType(oBackground.Groups, SolidEdgeFrameworkSupport.Groups)
                Dim oGroup As SolidEdgeFrameworkSupport.Group = Nothing

                For ii As Integer = 1 To oGroups.Count
                    oGroup = oGroups.Item(ii)
                    oBackgroundLines = oGroup.Lines2d
                    If oBackgroundLines.Count > 0 Then
                        rectDrawing = GetDrawingRect(oBackgroundLines, oSheetSetup.SheetWidth, oSheetSetup.SheetHeight)
                        ' The first group whose lines form a frame wins and ends the group search.
                        backgroundHasMPdrawing = Not rectDrawing Is Nothing
                        If backgroundHasMPdrawing Then
                            backgroundGroup = ii
                            Exit For
                        End If
                    End If
                    ToolBase.ReleaseCOM(oGroup)
                Next
                ToolBase.ReleaseCOM(oGroup)
                ToolBase.ReleaseCOM(oGroups)

                If backgroundHasMPdrawing = False Then

                    'wenn noch nicht gefunden -> suche nach blöcken
                    oBlockOccurrences = oBackground.BlockOccurrences
                    Dim oBlockOccurrence As SolidEdgeDraft.BlockOccurrence = Nothing

                    ' Only blocks spanning at least 80 percent of both sheet width and height
                    ' qualify, e.g. at least 0.336 by 0.2376 on a 0.42 by 0.297 sheet.
                    Dim dimDensity As Double = 0.8
                    Dim checkRect As MyRectangle
                    For blockNr As Integer = 1 To oBlockOccurrences.Count
                        oBlockOccurrence = oBlockOccurrences.Item(blockNr)
                        checkRect = New MyRectangle(oBlockOccurrence)

                        'wenn der block mindestens 80% der Seitenbreite und -höhe einnimmt

                        If checkRect.Width >= oSheetSetup.SheetWidth * dimDensity And checkRect.Height >= oSheetSetup.SheetHeight * dimDensity Then
                            oBackgroundLines = oBlockOccurrence.BlockView.Lines2d
                            rectDrawing = GetDrawingRect(oBackgroundLines, oSheetSetup.SheetWidth, oSheetSetup.SheetHeight)

                            backgroundHasMPdrawing = Not rectDrawing Is Nothing
                            If backgroundHasMPdrawing Then
                                ' Remembered so the frame block is not added as an obstacle below.
                                ' It stays 0 when the frame came from loose lines or a group, and
                                ' since block numbers start at 1, every block then counts as an
                                ' obstacle.
                                backgroundBlock = blockNr
                                Exit For
                            End If
                        End If

                        ToolBase.ReleaseCOM(oBlockOccurrence)
                    Next

                    ToolBase.ReleaseCOM(oBlockOccurrence)

                End If
            Else
                rectDrawing = GetDrawingRect(oBackgroundLines, oSheetSetup.SheetWidth, oSheetSetup.SheetHeight)
                backgroundHasMPdrawing = Not rectDrawing Is Nothing
            End If
        Else
            backgroundHasMPdrawing = False
        End If

        ' Obstacles are all other block occurrences, every text box on the background and each
        ' line of the collection the frame was found in.
        If backgroundHasMPdrawing Then
            oBlockOccurrences = oBackground.BlockOccurrences
            For blockNr As Integer = 1 To oBlockOccurrences.Count

                If blockNr <> backgroundBlock Then
                    Dim oBlockOccurrence As SolidEdgeDraft.BlockOccurrence = oBlockOccurrences.Item(blockNr)
                    Dim rectObjectBlock As New MyRectangle(oBlockOccurrence)
                    rectList.Add(rectObjectBlock)
                    ToolBase.ReleaseCOM(oBlockOccurrence)
                End If
            Next

            ' These are the background's text boxes; the table cells themselves live in the
            ' working sheet's collection.
            autoAreas = CType(oBackground.TextBoxes, SolidEdgeFrameworkSupport.TextBoxes)
            For Each item As SolidEdgeFrameworkSupport.TextBox In autoAreas
                Dim rectObjectText As New MyRectangle(item)
                rectList.Add(rectObjectText)
                ToolBase.ReleaseCOM(item)
            Next
            For Each item As SolidEdgeFrameworkSupport.Line2d In oBackgroundLines
                Dim rectObjectLine As New MyRectangle(item)
                rectList.Add(rectObjectLine)
                ToolBase.ReleaseCOM(item)
            Next
        Else

            ' The active sheet's setup replaces the background one, so both the full-sheet frame
            ' and the later width limit use the active sheet's size.
            oSheetSetup = SESheet.SheetSetup
            rectDrawing = New MyRectangle(0.0, 0.0, oSheetSetup.SheetWidth, oSheetSetup.SheetHeight)
        End If

        Select Case dockSelect
            Case TolTableProperties.TablePosition.BottomLeft
                ' Each case puts the table rectangle flush in the frame corner, e.g. BottomLeft
                ' with frame XMin 0.01, YMin 0.01 and a 0.05 by 0.096 table gives 0.01,0.01 to
                ' 0.06,0.106.
                rectTable = New MyRectangle(rectDrawing.XMin, rectDrawing.YMin, rectDrawing.XMin + tblWidth, rectDrawing.YMin + tblHeight)

                xStart = GetStartPosition(True, rectTable, rectList, oSheetSetup.SheetWidth, properties.LineWidth).XMin
                yStart = rectTable.YMin

            Case TolTableProperties.TablePosition.BottomRight
                rectTable = New MyRectangle(rectDrawing.XMax - tblWidth, rectDrawing.YMin, rectDrawing.XMax, rectDrawing.YMin + tblHeight)

                ' Right anchors return the right edge, matching the row writers that build columns
                ' leftward from it.
                xStart = GetStartPosition(False, rectTable, rectList, oSheetSetup.SheetWidth, properties.LineWidth).XMax
                yStart = rectTable.YMin


            Case TolTableProperties.TablePosition.TopLeft
                rectTable = New MyRectangle(rectDrawing.XMin, rectDrawing.YMax - tblHeight, rectDrawing.XMin + tblWidth, rectDrawing.YMax)

                xStart = GetStartPosition(True, rectTable, rectList, oSheetSetup.SheetWidth, properties.LineWidth).XMin
                ' Top anchors return the frame's top edge; PasTab_Zeichnen then lowers it by one
                ' line height.
                yStart = rectTable.YMax

            Case TolTableProperties.TablePosition.TopRight
                rectTable = New MyRectangle(rectDrawing.XMax - tblWidth, rectDrawing.YMax - tblHeight, rectDrawing.XMax, rectDrawing.YMax)

                xStart = GetStartPosition(False, rectTable, rectList, oSheetSetup.SheetWidth, properties.LineWidth).XMax
                yStart = rectTable.YMax

        End Select

        ToolBase.ReleaseCOM(SESheet)
        ToolBase.ReleaseCOM(oBackground)
        ToolBase.ReleaseCOM(oSheetSetup)
        ToolBase.ReleaseCOM(autoAreas)
        ToolBase.ReleaseCOM(oBackgroundLines)
        ToolBase.ReleaseCOM(oBlockOccurrences)
    End Sub


    ''' <summary>
    ''' Slides a copy of rcCheck sideways, right with XIncrement and left otherwise, until it
    ''' overlaps none of the obstacles. The obstacle scan restarts after every move. If a move takes
    ''' it past maxWidth or below 0, the unmoved rcCheck is returned. After at least one move, the
    ''' line-width gap added on each step is taken back once.
    ''' </summary>
    Private Function GetStartPosition(ByVal XIncrement As Boolean, ByVal rcCheck As MyRectangle, ByVal listRC As List(Of MyRectangle), ByVal maxWidth As Double, ByVal lineWidth As Double) As MyRectangle
        Dim found As Boolean = False
        Dim searching As Boolean = True
        Dim cut As Boolean = False
        Dim rcTest As New MyRectangle(rcCheck)

        Do While searching
            found = False

            For Each rc As MyRectangle In listRC
                If rc.AreaIntersects(rcTest) Then
                    If XIncrement Then
                        ' Moves right so that the left edge lands one line width right of the
                        ' obstacle's right edge.
                        rcTest.Move(rc.XMax - rcTest.XMin + lineWidth, 0)

                        ' Leaving the sheet on the right gives up, and the table stays at the
                        ' frame corner.
                        If rcTest.XMax > maxWidth Then
                            Return rcCheck
                        End If
                    Else
                        ' Mirror of the right move: the right edge ends one line width left of the
                        ' obstacle's left edge.
                        rcTest.Move(-(rcTest.XMax - rc.XMin) - lineWidth, 0)

                        If rcTest.XMin < 0 Then
                            Return rcCheck
                        End If
                    End If

                    found = True
                    cut = True
                    Exit For
                End If

            Next
            If Not found Then
                searching = False
            End If
        Loop
        ' Worked example moving right: XMin 0.02, obstacle XMax 0.05 and lineWidth 0.0005 move the
        ' test rectangle by 0.0305 to XMin 0.0505. With no further overlap, this step pulls it
        ' back to 0.05, flush with the obstacle.
        If cut Then
            If XIncrement Then
                rcTest.Move(-lineWidth, 0)
            Else
                rcTest.Move(lineWidth, 0)
            End If
        End If
        Return rcTest
    End Function

    ''' <summary>
    ''' Writes one centered header row at YPos with the columns of the chosen form. With
    ''' XPositiveDirection, XPos is the left edge and columns follow rightward. Otherwise XPos is
    ''' the right edge, and each column starts at XPos minus its own width and the widths to its
    ''' right. Leftward Tolerances example: XPos 0.4, BreiteMass 0.03 and BreiteAbmass 0.02 put
    ''' Passmaß at 0.35 and Abmaß at 0.38.
    ''' </summary>
    Private Sub ZeichneKopfzeile(ByVal TabAttributes As TolTableProperties, ByVal XPos As Double, ByVal YPos As Double, _
                                ByVal XPositiveDirection As Boolean, ByVal oTextBoxes As SolidEdgeFrameworkSupport.TextBoxes)
        Dim StartCol As Double = XPos    'Aktuelle Spalte relativ zum Ursprung
        Dim StartRow As Double = YPos    'Aktuelle Reihe relativ zum Ursprung

        'Spalten Überschriften setzen
        If XPositiveDirection Then
            With TabAttributes
                Select Case .TabellenForm
                    Case TolTableProperties.TableForm.Tolerances
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(0), .BreiteMass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol = XPos + .BreiteMass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(1), .BreiteAbmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)

                    Case TolTableProperties.TableForm.Limits

                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(0), .BreiteMass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol = XPos + .BreiteMass

                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(4), .BreiteGrenzmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)

                    Case TolTableProperties.TableForm.TolerancesLimits
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(0), .BreiteMass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol = XPos + .BreiteMass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(1), .BreiteAbmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol += .BreiteAbmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(4), .BreiteGrenzmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)


                    ' The header order Passmaß, Abmaß, Höchstmaß, Mindestmaß matches this form's
                    ' data row.
                    Case TolTableProperties.TableForm.ToleranceUpperLower
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(0), .BreiteMass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol = XPos + .BreiteMass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(1), .BreiteAbmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol += .BreiteAbmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(2), .BreiteHoechstmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol += TabAttributes.BreiteHoechstmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(3), .BreiteMindestmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)

                    Case TolTableProperties.TableForm.UpperLower
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(0), .BreiteMass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol = XPos + .BreiteMass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(2), .BreiteHoechstmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol += .BreiteHoechstmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(3), .BreiteMindestmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)


                End Select
            End With
        Else        'NegativeRichtung
            With TabAttributes
                Select Case .TabellenForm
                    Case TolTableProperties.TableForm.Tolerances


                        StartCol = XPos - .BreiteMass - .BreiteAbmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(0), .BreiteMass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol = XPos - .BreiteAbmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(1), .BreiteAbmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                    Case TolTableProperties.TableForm.Limits

                        StartCol = XPos - .BreiteMass - .BreiteGrenzmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(0), .BreiteMass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol = XPos - .BreiteGrenzmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(4), .BreiteGrenzmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)

                    Case TolTableProperties.TableForm.TolerancesLimits
                        StartCol = XPos - .BreiteMass - .BreiteAbmass - .BreiteGrenzmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(0), .BreiteMass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol = XPos - .BreiteAbmass - .BreiteGrenzmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(1), .BreiteAbmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol = XPos - .BreiteGrenzmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(4), .BreiteGrenzmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)

                    Case TolTableProperties.TableForm.ToleranceUpperLower
                        StartCol = XPos - .BreiteMass - .BreiteAbmass - .BreiteHoechstmass - .BreiteMindestmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(0), .BreiteMass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol = XPos - .BreiteAbmass - .BreiteHoechstmass - .BreiteMindestmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(1), .BreiteAbmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol = XPos - .BreiteHoechstmass - .BreiteMindestmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(2), .BreiteHoechstmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol = XPos - .BreiteMindestmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(3), .BreiteMindestmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)

                    Case TolTableProperties.TableForm.UpperLower
                        StartCol = XPos - .BreiteMass - .BreiteHoechstmass - .BreiteMindestmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(0), .BreiteMass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol = XPos - .BreiteHoechstmass - .BreiteMindestmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(2), .BreiteHoechstmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)
                        StartCol = XPos - .BreiteMindestmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, TextHeaders(3), .BreiteMindestmass, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHJustCentered)

                End Select
            End With
        End If

    End Sub

    ''' <summary>
    ''' Writes one data row with the same column geometry as ZeichneKopfzeile, using each column's
    ''' own horizontal alignment. The fit column and the single-value limit columns use TextNormal;
    ''' the two-line deviation and limit texts use TextHalbe.
    ''' </summary>
    Private Sub ZeichneDatenZeile(ByVal TabAttributes As TolTableProperties, ByVal XPos As Double, ByVal YPos As Double, _
                    ByVal XPositiveDirection As Boolean, ByVal Passung As String, ByVal Toleranz As String, ByVal Hoechstmass As String, ByVal Mindestmass As String, ByVal Grenz As String, ByVal oTextBoxes As SolidEdgeFrameworkSupport.TextBoxes)
        Dim StartCol As Double = XPos    'Aktuelle Spalte relativ zum Ursprung
        Dim StartRow As Double = YPos    'Aktuelle Reihe relativ zum Ursprung

        'Daten zeile einzeichnen
        If XPositiveDirection Then
            With TabAttributes
                Select Case .TabellenForm
                    Case TolTableProperties.TableForm.Tolerances
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Passung, .BreiteMass, .HAlignMass)
                        StartCol = XPos + .BreiteMass
                        TextHalbe(TabAttributes, oTextBoxes, StartCol, StartRow, Toleranz, .BreiteAbmass, .HAlignAbmass)

                    Case TolTableProperties.TableForm.Limits
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Passung, .BreiteMass, .HAlignMass)
                        StartCol = XPos + .BreiteMass
                        TextHalbe(TabAttributes, oTextBoxes, StartCol, StartRow, Grenz, .BreiteGrenzmass, .HAlignGrenzmass)

                    Case TolTableProperties.TableForm.TolerancesLimits
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Passung, .BreiteMass, .HAlignMass)
                        StartCol = XPos + .BreiteMass
                        TextHalbe(TabAttributes, oTextBoxes, StartCol, StartRow, Toleranz, .BreiteAbmass, .HAlignAbmass)
                        StartCol += .BreiteAbmass
                        TextHalbe(TabAttributes, oTextBoxes, StartCol, StartRow, Grenz, .BreiteGrenzmass, .HAlignGrenzmass)

                    Case TolTableProperties.TableForm.ToleranceUpperLower
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Passung, .BreiteMass, .HAlignMass)
                        StartCol = XPos + .BreiteMass
                        TextHalbe(TabAttributes, oTextBoxes, StartCol, StartRow, Toleranz, .BreiteAbmass, .HAlignAbmass)
                        StartCol += .BreiteAbmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Hoechstmass, .BreiteHoechstmass, .HAlignHoechstmass)
                        StartCol += .BreiteHoechstmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Mindestmass, .BreiteMindestmass, .HAlignMindestmass)

                    Case TolTableProperties.TableForm.UpperLower
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Passung, .BreiteMass, .HAlignMass)
                        StartCol = XPos + .BreiteMass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Hoechstmass, .BreiteHoechstmass, .HAlignHoechstmass)
                        StartCol += .BreiteHoechstmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Mindestmass, .BreiteMindestmass, .HAlignMindestmass)

                End Select
            End With
        Else        'NegativeRichtung
            With TabAttributes
                Select Case .TabellenForm
                    Case TolTableProperties.TableForm.Tolerances
                        StartCol = XPos - .BreiteMass - .BreiteAbmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Passung, .BreiteMass, .HAlignMass)
                        StartCol = XPos - .BreiteAbmass
                        TextHalbe(TabAttributes, oTextBoxes, StartCol, StartRow, Toleranz, .BreiteAbmass, .HAlignAbmass)

                    Case TolTableProperties.TableForm.Limits
                        StartCol = XPos - .BreiteMass - .BreiteGrenzmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Passung, .BreiteMass, .HAlignMass)
                        StartCol = XPos - .BreiteGrenzmass
                        TextHalbe(TabAttributes, oTextBoxes, StartCol, StartRow, Grenz, .BreiteGrenzmass, .HAlignGrenzmass)

                    Case TolTableProperties.TableForm.TolerancesLimits
                        StartCol = XPos - .BreiteMass - .BreiteAbmass - .BreiteGrenzmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Passung, .BreiteMass, .HAlignMass)
                        StartCol = XPos - .BreiteAbmass - .BreiteGrenzmass
                        TextHalbe(TabAttributes, oTextBoxes, StartCol, StartRow, Toleranz, .BreiteAbmass, .HAlignAbmass)
                        StartCol = XPos - .BreiteGrenzmass
                        TextHalbe(TabAttributes, oTextBoxes, StartCol, StartRow, Grenz, .BreiteGrenzmass, .HAlignGrenzmass)

                    Case TolTableProperties.TableForm.ToleranceUpperLower
                        StartCol = XPos - .BreiteMass - .BreiteAbmass - .BreiteHoechstmass - .BreiteMindestmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Passung, .BreiteMass, .HAlignMass)
                        StartCol = XPos - .BreiteAbmass - .BreiteHoechstmass - .BreiteMindestmass
                        TextHalbe(TabAttributes, oTextBoxes, StartCol, StartRow, Toleranz, .BreiteAbmass, .HAlignAbmass)
                        StartCol = XPos - .BreiteHoechstmass - .BreiteMindestmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Hoechstmass, .BreiteHoechstmass, .HAlignHoechstmass)
                        StartCol = XPos - .BreiteMindestmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Mindestmass, .BreiteMindestmass, .HAlignMindestmass)

                    Case TolTableProperties.TableForm.UpperLower
                        StartCol = XPos - .BreiteMass - .BreiteHoechstmass - .BreiteMindestmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Passung, .BreiteMass, .HAlignMass)
                        StartCol = XPos - .BreiteHoechstmass - .BreiteMindestmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Hoechstmass, .BreiteHoechstmass, .HAlignHoechstmass)
                        StartCol = XPos - .BreiteMindestmass
                        TextNormal(TabAttributes, oTextBoxes, StartCol, StartRow, Mindestmass, .BreiteMindestmass, .HAlignMindestmass)

                End Select
            End With
        End If

    End Sub

    ''' <summary>
    ''' Deletes every text box in the passed collection whose layer name equals the table layer's
    ''' name. Counting down from the last index keeps the indices still to be visited valid after a
    ''' delete. An empty layer skips the loop entirely.
    ''' </summary>
    Private Sub ClearTable(ByVal oTextBoxes As SolidEdgeFrameworkSupport.TextBoxes, ByVal TableLayer As SolidEdgeFramework.Layer)
        'Löschen Tabelle
        If TableLayer.IsEmpty = False Then
            Dim CurIdx As Integer
            Dim Layername As String = TableLayer.Name

            For CurIdx = oTextBoxes.Count To 1 Step -1
                If oTextBoxes.Item(CurIdx).Layer = Layername Then oTextBoxes.Item(CurIdx).Delete()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Creates one bordered cell from two corners inset by RandOffset on every side, e.g. X 0.1,
    ''' FeldBreite 0.03 and RandOffset 0.001 give 0.101 to 0.129 in X. It then sets text, a
    ''' continuous border of LineWidth, font, size and alignment, and last the height. Any exception
    ''' is swallowed, so a failing cell is simply missing from the table.
    ''' </summary>
    Private Sub TextNormal(ByVal TabAttributes As TolTableProperties, ByVal oTextBoxes As SolidEdgeFrameworkSupport.TextBoxes, _
                           ByVal X As Double, ByVal Y As Double, ByVal Text As String, ByVal FeldBreite As Double, _
                           ByVal HAlign As SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants)
        Dim oTextBox As SolidEdgeFrameworkSupport.TextBox = Nothing
        Dim oTextEdit As SolidEdgeFrameworkSupport.TextEdit = Nothing
        Try
            oTextBox = oTextBoxes.AddByTwoPoints(X + TabAttributes.RandOffset, Y + TabAttributes.RandOffset, 0.0, _
                                 X + FeldBreite - TabAttributes.RandOffset, Y + TabAttributes.LineHeight - TabAttributes.RandOffset, 0.0)
            oTextEdit = oTextBox.Edit
            oTextBox.Text = Text

            oTextBox.BorderLineStyle = "Continuous"
            oTextBox.BorderLineWidth = TabAttributes.LineWidth
            oTextBox.BorderType = SolidEdgeFrameworkSupport.TextBorderTypeConstants.igTextBorderLine
            oTextBox.BorderOffset = TabAttributes.RandOffset
            oTextEdit.TextSize = TabAttributes.Schriftgrad
            oTextEdit.Font = TabAttributes.Schriftart
            oTextEdit.HorizontalAlignment = HAlign


            oTextBox.Height = TabAttributes.Schriftgrad
        Catch ex As Exception

        Finally
            ToolBase.ReleaseCOM(oTextEdit)
            ToolBase.ReleaseCOM(oTextBox)
        End Try
    End Sub

    ''' <summary>
    ''' Same cell as TextNormal but at half the font size, so two lines such as upper over lower
    ''' deviation fit one row; the box height is still set to the full font size.
    ''' </summary>
    Private Sub TextHalbe(ByVal TabAttributes As TolTableProperties, ByVal SETextBoxes As SolidEdgeFrameworkSupport.TextBoxes, _
                          ByVal X As Double, ByVal Y As Double, ByVal Text As String, ByVal FeldBreite As Double, _
                          ByVal HAlign As SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants)
        Dim oTextBox As SolidEdgeFrameworkSupport.TextBox = Nothing
        Dim oTextEdit As SolidEdgeFrameworkSupport.TextEdit = Nothing
        Try
            oTextBox = SETextBoxes.AddByTwoPoints(X + TabAttributes.RandOffset, Y + TabAttributes.RandOffset, 0.0, _
                                 X + FeldBreite - TabAttributes.RandOffset, Y + TabAttributes.LineHeight - TabAttributes.RandOffset, 0.0)
            oTextEdit = oTextBox.Edit
            oTextBox.Text = Text

            oTextBox.BorderLineStyle = "Continuous"
            oTextBox.BorderLineWidth = TabAttributes.LineWidth
            oTextBox.BorderType = SolidEdgeFrameworkSupport.TextBorderTypeConstants.igTextBorderLine
            oTextBox.Edit.TextSize = TabAttributes.Schriftgrad / 2
            oTextBox.BorderOffset = TabAttributes.RandOffset
            oTextBox.Edit.Font = TabAttributes.Schriftart
            oTextBox.Edit.HorizontalAlignment = HAlign
            oTextBox.Height = TabAttributes.Schriftgrad
        Catch ex As Exception

        Finally
            ToolBase.ReleaseCOM(oTextEdit)
            ToolBase.ReleaseCOM(oTextBox)
        End Try
    End Sub

    ''' <summary>
    ''' Rectangle built on Area2D from Solid Edge elements. Each element constructor adds the two
    ''' corners the element's Range reports. When the element is Nothing or Range throws, no points
    ''' are added. AddLine lets GetDrawingRect add the corners of several frame lines to one
    ''' rectangle.
    ''' </summary>
    Public Class MyRectangle
        Inherits Geometry.Area2D

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' GetStartPosition builds its movable test rectangle through this constructor.
        ''' </summary>
        Public Sub New(ByVal a As Geometry.Area2D)
            MyBase.New()
            AddArea(a)
        End Sub

        ''' <summary>
        ''' Two opposite corners given directly; used for the full-sheet frame and for the table
        ''' rectangle.
        ''' </summary>
        Public Sub New(ByVal xmin As Double, ByVal ymin As Double, ByVal xmax As Double, ByVal ymax As Double)
            MyBase.New()
            AddPoint(xmin, ymin)
            AddPoint(xmax, ymax)
        End Sub

        Public Sub New(ByVal BOcc As SolidEdgeDraft.BlockOccurrence)
            MyBase.New()
            Dim xmin, ymin, xmax, ymax As Double
            If Not BOcc Is Nothing Then
                Try
                    BOcc.Range(xmin, ymin, xmax, ymax)
                    AddPoint(xmin, ymin)
                    AddPoint(xmax, ymax)
                Catch ex As Exception
                End Try
            End If
        End Sub

        Public Sub New(ByVal TBox As SolidEdgeFrameworkSupport.TextBox)
            MyBase.New()
            Dim xmin, ymin, xmax, ymax As Double
            If Not TBox Is Nothing Then
                Try
                    TBox.Range(xmin, ymin, xmax, ymax)
                    AddPoint(xmin, ymin)
                    AddPoint(xmax, ymax)
                Catch ex As Exception
                End Try
            End If
        End Sub

        Public Sub New(ByVal Line As SolidEdgeFrameworkSupport.Line2d)
            MyBase.New()
            Dim xmin, ymin, xmax, ymax As Double
            If Not Line Is Nothing Then
                Try
                    Line.Range(xmin, ymin, xmax, ymax)
                    AddPoint(xmin, ymin)
                    AddPoint(xmax, ymax)
                Catch ex As Exception
                End Try
            End If

        End Sub

        ''' <summary>
        ''' Adds a line's range corners to an existing rectangle; a Nothing line or a failing Range
        ''' adds nothing.
        ''' </summary>
        Public Sub AddLine(ByVal Line As SolidEdgeFrameworkSupport.Line2d)
            Dim xmin, ymin, xmax, ymax As Double
            If Not Line Is Nothing Then
                Try
                    Line.Range(xmin, ymin, xmax, ymax)
                    AddPoint(xmin, ymin)
                    AddPoint(xmax, ymax)
                Catch ex As Exception
                End Try
            End If

        End Sub

    End Class

End Module
