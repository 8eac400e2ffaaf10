' Reads a Solid Edge draft dimension and turns its nominal value, tolerance class, upper and lower
' tolerances and limits into formatted strings. GetDimTolStrings, GetDimTolStrings1 and
' GetDimTolStrings2 only fill in default arguments and pass through to GetDimTolStrings3.
' GetDimTolStrings3 filters the dimension by display type, dimension type and the requested
' DimFilterSelection, then hands linear dimensions to GetDimTolerances and angular ones to
' GetDimAngularTolerances. Those helpers read either a fit class, looked up through SEClassFits
' with the shared SE_ClassesFile, or the manually entered tolerance texts, and turn them into
' numbers with ParseTolerances. GetDimTolStrings3 then formats the numbers with FormatValue, or
' builds an error message when no tolerance could be parsed.
Imports System.Globalization

Module SE_Dimensions

    'Dimension Display Types (Solid Edge)
    Const DDTNominal As SolidEdgeFrameworkSupport.DimDispTypeConstants = 1
    Const DDTBasic As SolidEdgeFrameworkSupport.DimDispTypeConstants = 5
    Const DDTReference As SolidEdgeFrameworkSupport.DimDispTypeConstants = 6
    Const DDTBlank As SolidEdgeFrameworkSupport.DimDispTypeConstants = 8
    Const DDTTolerance As SolidEdgeFrameworkSupport.DimDispTypeConstants = 2
    Const DDTLimits As SolidEdgeFrameworkSupport.DimDispTypeConstants = 4
    Const DDTUnitTolerance As SolidEdgeFrameworkSupport.DimDispTypeConstants = 15
    Const DDTClassfit As SolidEdgeFrameworkSupport.DimDispTypeConstants = 3
    Const DDTClassAndTolerance As SolidEdgeFrameworkSupport.DimDispTypeConstants = 9
    Const DDTClassAndLimits As SolidEdgeFrameworkSupport.DimDispTypeConstants = 11
    Const DDTHoleShaft As SolidEdgeFrameworkSupport.DimDispTypeConstants = 10
    Const DDTHoleShaftAndToleraces As SolidEdgeFrameworkSupport.DimDispTypeConstants = 14
    Const DDTHoleShaftTolerancesOnly As SolidEdgeFrameworkSupport.DimDispTypeConstants = 13
    Const DDTHoleCallout As SolidEdgeFrameworkSupport.DimDispTypeConstants = 12

    ''' <summary>
    ''' Passed as FitsFileName to every SEClassFits created in GetDimTolerances, so it must hold the
    ''' fits file name before any dimension with a class is processed.
    ''' </summary>
    Public SE_ClassesFile As String

    ''' <summary>
    ''' Only changes which class string is read for the hole-and-shaft display types; ReadShaft also
    ''' makes GetDimTolStrings3 reject a dimension that has no standard fit, or is angular, unless
    ''' it shows a hole-and-shaft type.
    ''' </summary>
    Public Enum ToleranceClassReadMode
        ReadTolOrHole = 0
        ReadShaft = 1
    End Enum

    ''' <summary>
    ''' Chooses which dimensions GetDimTolStrings3 reports: all toleranced or classed ones, only
    ''' those carrying a class, or only those with manual tolerances and no class.
    ''' </summary>
    Public Enum DimFilterSelection
        TolerancesAndClasses = 1
        OnlyClasses = 2
        OnlyTolerances = 3
    End Enum

    ''' <summary>
    ''' Shortest entry point: the display text is not read, so DimValue is always formatted from the
    ''' numeric value; the hole class is read, unit tolerances are skipped and the error message is
    ''' dropped. DimFilter arrives as an Integer and is handed on as a DimFilterSelection; a value
    ''' outside 1 to 3 matches no filter case, so the tolerance outputs stay "?" and the call still
    ''' returns True unless a display-type check rejected the dimension first.
    ''' </summary>
    Public Function GetDimTolStrings(ByVal SEDim As SolidEdgeFrameworkSupport.Dimension, _
                                     ByVal DimFilter As Integer, _
                                     ByVal ConvertMessage As String, _
                                     ByRef DimValue As String, _
                                     ByRef TolClass As String, _
                                     ByRef UpperTolerance As String, _
                                     ByRef LowerTolerance As String, _
                                     ByRef UpperLimit As String, _
                                     ByRef LowerLimit As String, _
                                     ByVal DecValue As Integer, _
                                     ByVal DecTol As Integer, _
                                     ByVal DecLimit As Integer) As Boolean

        Return GetDimTolStrings1(SEDim, DimFilter, ConvertMessage, DimValue, False, TolClass, UpperTolerance, LowerTolerance, _
                                 UpperLimit, LowerLimit, DecValue, DecTol, DecLimit)
    End Function

    ''' <summary>
    ''' Same as GetDimTolStrings, except that the caller decides whether DimValue is taken from the
    ''' displayed text of the dimension.
    ''' </summary>
    Public Function GetDimTolStrings1(ByVal SEDim As SolidEdgeFrameworkSupport.Dimension, _
                                     ByVal DimFilter As DimFilterSelection, _
                                     ByVal ConvertMessage As String, _
                                     ByRef DimValue As String, _
                                     ByVal UseDisplayValue As Boolean, _
                                     ByRef TolClass As String, _
                                     ByRef UpperTolerance As String, _
                                     ByRef LowerTolerance As String, _
                                     ByRef UpperLimit As String, _
                                     ByRef LowerLimit As String, _
                                     ByVal DecValue As Integer, _
                                     ByVal DecTol As Integer, _
                                     ByVal DecLimit As Integer) As Boolean

        Return GetDimTolStrings2(SEDim, DimFilter, ToleranceClassReadMode.ReadTolOrHole, ConvertMessage, DimValue, _
                                 UseDisplayValue, TolClass, UpperTolerance, LowerTolerance, UpperLimit, LowerLimit, _
                                 DecValue, DecTol, DecLimit)
    End Function

    ''' <summary>
    ''' Adds the hole or shaft class choice. Unit tolerances and manual limits are still not read,
    ''' and the message built by GetDimTolStrings3 is not passed back.
    ''' </summary>
    Public Function GetDimTolStrings2(ByVal SEDim As SolidEdgeFrameworkSupport.Dimension, _
                                     ByVal DimFilter As DimFilterSelection, _
                                     ByVal ClassReadMode As ToleranceClassReadMode, _
                                     ByVal ConvertMessage As String, _
                                     ByRef DimValue As String, _
                                     ByVal UseDisplayValue As Boolean, _
                                     ByRef TolClass As String, _
                                     ByRef UpperTolerance As String, _
                                     ByRef LowerTolerance As String, _
                                     ByRef UpperLimit As String, _
                                     ByRef LowerLimit As String, _
                                     ByVal DecValue As Integer, _
                                     ByVal DecTol As Integer, _
                                     ByVal DecLimit As Integer) As Boolean

        ' Receives the message GetDimTolStrings3 builds when tolerances cannot be parsed.
        Dim ErrMessage As String = ""
        Return GetDimTolStrings3(SEDim, DimFilter, ClassReadMode, ConvertMessage, DecValue, DecTol, _
                                 DecLimit, DimValue, UseDisplayValue, _
                                 False, TolClass, UpperTolerance, LowerTolerance, UpperLimit, LowerLimit, _
                                 ErrMessage)
    End Function

    ''' <summary>
    ''' Main worker. It returns False when the dimension is filtered out: a display type without
    ''' tolerances, a zero-value blank dimension, a missing shaft class or a filter mismatch. In
    ''' every other case it returns True, even when tolerances could not be parsed; ErrMessage then
    ''' holds "UPDATE", or ConvertMessage followed by the nominal value and the raw class or
    ''' tolerance texts. On a False return the outputs may still hold "?" placeholders or display
    ''' text read so far.
    ''' </summary>
    Public Function GetDimTolStrings3(ByVal SEDim As SolidEdgeFrameworkSupport.Dimension, _
                                     ByVal DimFilter As DimFilterSelection, _
                                     ByVal ClassReadMode As ToleranceClassReadMode, _
                                     ByVal ConvertMessage As String, _
                                     ByVal DecValue As Integer, _
                                     ByVal DecTol As Integer, _
                                     ByVal DecLimit As Integer, _
                                     ByRef DimValue As String, _
                                     ByVal UseDisplayValue As Boolean, _
                                     ByVal ReadUnitTolerances As Boolean, _
                                     ByRef TolClass As String, _
                                     ByRef UpperTolerance As String, _
                                     ByRef LowerTolerance As String, _
                                     ByRef UpperLimit As String, _
                                     ByRef LowerLimit As String, _
                                     ByRef ErrMessage As String) As Boolean

        'DimValue is reads optionally (see UseDisplayValue
        'TolClass reads tolerance class or hole and shaft class depending on ClassReadMode
        LowerTolerance = ""
        UpperTolerance = ""
        LowerLimit = ""
        UpperLimit = ""
        Dim SEDisplayData As SolidEdgeFrameworkSupport.DisplayData = Nothing
        Dim SEDimStyle As SolidEdgeFrameworkSupport.DimStyle = Nothing
        Dim FoundClass As String = ""
        DimValue = ""
        TolClass = ""
        Dim UpperDouble As Double
        Dim LowerDouble As Double
        Dim bAngular As Boolean = False
        ' Starts True so that only the zero-value checks below can cancel the dimension; later it
        ' is reused as the success flag of the tolerance helpers.
        Dim bValueFilter As Boolean = True
        Dim BaseValue As Double

        Dim dDoc As SolidEdgeDraft.DraftDocument
        ErrMessage = ""

        'Testing Dimension Types
        With SEDim
            ' For limits the display text is not read, so DimValue is later formatted from the
            ' numeric nominal value.
            Select Case .DisplayType
                Case DDTNominal, DDTBasic, DDTReference, DDTBlank, _
                     DDTHoleCallout
                    'No tolerances or classes
                    Return False
                Case DDTLimits
                    'No Tolerances or classes available
                    UseDisplayValue = False
            End Select

            'Check for angular dimension
            If SEDim.DimensionType = 11 Then
                bAngular = True
                bValueFilter = SEDim.Value <> 0
            ElseIf SEDim.DimensionType = 3 Or SEDim.DimensionType = 7 Then
                bAngular = True
            ElseIf SEDim.DimensionType = 8 Then
                bValueFilter = SEDim.Value <> 0
            Else
                bAngular = False
                bValueFilter = True
            End If

            ' In shaft mode, a dimension without standard limit-and-fit tolerances, or any angular
            ' dimension, is kept only when its display type is one of the three hole-and-shaft
            ' types.
            If ClassReadMode = ToleranceClassReadMode.ReadShaft AndAlso (.UseStandardLimitAndFitTolerance = False Or bAngular) Then
                If .DisplayType <> DDTHoleShaft And .DisplayType <> DDTHoleShaftAndToleraces And .DisplayType <> DDTHoleShaftTolerancesOnly Then
                    'No shaft class available
                    Return False
                End If
            End If
        End With

        'Get Nominal Value
        If UseDisplayValue Then
            ' Chooses which display-data text item holds the nominal value. Types 1, 3, 6, 7, 8,
            ' 10 and 11 use item 0; types 2 and 9 always use item 1; types 4 and 5 use item 0 when
            ' the style suppresses the diameter automatically and item 1 otherwise. Any type not
            ' listed leaves DimValue empty.
            Try
                'Get Display Data
                SEDisplayData = SEDim.GetDisplayData
                'Display data item "0" is the nominal Dimension value
                Select Case SEDim.DimensionType
                    Case 1, 6, 10
                        'No tolerances here. Read the nominal value of the dimension
                        SEDisplayData.GetTextAtIndex(0, DimValue, 0, 0, 0, 0, 0, 0, 0, 0, 0)
                    Case 8
                        'blank dimension
                        If SEDim.Value <> 0 Then
                            'Blank dimensions with width 0 are not displayed
                            SEDisplayData.GetTextAtIndex(0, DimValue, 0, 0, 0, 0, 0, 0, 0, 0, 0)
                        End If
                    Case 3, 7
                        'angular dimensions
                        bAngular = True
                        SEDisplayData.GetTextAtIndex(0, DimValue, 0, 0, 0, 0, 0, 0, 0, 0, 0)
                    Case 11
                        bAngular = True
                        If SEDim.Value <> 0 Then
                            'Blank dimensions with width 0 are not displayed
                            SEDisplayData.GetTextAtIndex(0, DimValue, 0, 0, 0, 0, 0, 0, 0, 0, 0)
                        End If
                    Case 4
                        SEDimStyle = SEDim.Style
                        If SEDimStyle.AutoSuppressDiameter = True Then
                            SEDisplayData.GetTextAtIndex(0, DimValue, 0, 0, 0, 0, 0, 0, 0, 0, 0)
                        Else
                            SEDisplayData.GetTextAtIndex(1, DimValue, 0, 0, 0, 0, 0, 0, 0, 0, 0)
                        End If
                    Case 9
                        'The fit is always read from index 1
                        SEDisplayData.GetTextAtIndex(1, DimValue, 0, 0, 0, 0, 0, 0, 0, 0, 0)
                    Case 5
                        SEDimStyle = SEDim.Style
                        If SEDimStyle.AutoSuppressDiameter = True Then
                            SEDisplayData.GetTextAtIndex(0, DimValue, 0, 0, 0, 0, 0, 0, 0, 0, 0)
                        Else
                            SEDisplayData.GetTextAtIndex(1, DimValue, 0, 0, 0, 0, 0, 0, 0, 0, 0)
                        End If
                    Case 2
                        'Also the tolerance are always read from index 1
                        SEDisplayData.GetTextAtIndex(1, DimValue, 0, 0, 0, 0, 0, 0, 0, 0, 0)
                End Select

                'Release COM Objects
                ToolBase.ReleaseCOM(SEDisplayData)
                ' SEDimStyle is only assigned for types 4 and 5; for the others it is still
                ' Nothing here.
                ToolBase.ReleaseCOM(SEDimStyle)
            Catch ex As Exception
                'Error reading dimension values or tolerance classes
                ToolBase.ReleaseCOM(SEDisplayData)
            End Try
        End If
        'Check if output has to be filtered for classes or tolerances
        If bValueFilter = False Then
            'Filter cancels dimension
            Return False
        End If

        ' From here on, bValueFilter means that tolerances were read and parsed. The "?"
        ' placeholders survive only when no helper is called below, because both helpers clear
        ' their text outputs on entry.
        bValueFilter = False
        UpperTolerance = "?"
        LowerTolerance = "?"
        UpperLimit = "?"
        LowerLimit = "?"

        'Dimension is always a Solid Edge draft dimension
        dDoc = SEDim.Document
        dDoc = Nothing


        Select Case DimFilter
            ' Linear dimensions always go to GetDimTolerances. Angular ones go to
            ' GetDimAngularTolerances only for the limits, tolerance and unit-tolerance display
            ' types; any other angular type is rejected.
            Case DimFilterSelection.TolerancesAndClasses
                'Tolerance and class
                If bAngular Then
                    'Angular. Only tolerance
                    If SEDim.DisplayType = DDTLimits Or SEDim.DisplayType = DDTTolerance Or SEDim.DisplayType = DDTUnitTolerance Then
                        bValueFilter = GetDimAngularTolerances(SEDim, ReadUnitTolerances, BaseValue, UpperDouble, LowerDouble, UpperTolerance, LowerTolerance)
                    Else
                        'Only values filter dimension
                        Return False
                    End If
                Else
                    bValueFilter = GetDimTolerances(SEDim, ClassReadMode, ReadUnitTolerances, BaseValue, FoundClass, UpperDouble, LowerDouble, UpperTolerance, LowerTolerance)
                End If
            Case DimFilterSelection.OnlyClasses
                'Only classes are needed, no tolerances nor nominal values
                If bAngular Then
                    Return False
                End If
                ' A dimension counts as classed when standard limit-and-fit tolerances are on or
                ' the display type shows a class fit, with or without tolerance. Angular
                ' dimensions never reach this test.
                If SEDim.UseStandardLimitAndFitTolerance Or SEDim.DisplayType = DDTClassfit Or SEDim.DisplayType = DDTClassAndTolerance Then
                    bValueFilter = GetDimTolerances(SEDim, ClassReadMode, ReadUnitTolerances, BaseValue, FoundClass, UpperDouble, LowerDouble, UpperTolerance, LowerTolerance)
                Else
                    'No Classes, no output
                    Return False
                End If
            Case DimFilterSelection.OnlyTolerances
                'Only tolerances are needed, no classes or values
                If SEDim.UseStandardLimitAndFitTolerance Or SEDim.DisplayType = DDTClassfit Or SEDim.DisplayType = DDTClassAndTolerance Then
                    'No Tolerance filter requested, no output
                    Return False
                End If
                If bAngular Then
                    'Get Angular Dimnension and tolerance
                    bValueFilter = GetDimAngularTolerances(SEDim, ReadUnitTolerances, BaseValue, UpperDouble, LowerDouble, UpperTolerance, LowerTolerance)
                Else
                    'Get Dimension, classes are not needed
                    bValueFilter = GetDimTolerances(SEDim, ClassReadMode, ReadUnitTolerances, BaseValue, FoundClass, UpperDouble, LowerDouble, UpperTolerance, LowerTolerance)
                End If
        End Select

        ' BaseValue was set by the helper: Value times 1000 for linear dimensions, or Value in
        ' degrees for angular ones. It stays 0 when the helper returned before setting it. For
        ' example FormatValue(45, 1) & "°" gives "45.0°". A DimValue read from the display text is
        ' kept as read.
        If UseDisplayValue = False Then
            'Get numerical value
            If bAngular Then
                DimValue = FormatValue(BaseValue, DecValue) & "°"
            Else
                DimValue = FormatValue(BaseValue, DecValue)
            End If
        End If

        'Report dimension Values
        If bValueFilter Then
            'Final report of the dimension
            TolClass = FoundClass
            ' Tolerances are signed for output: a positive value gets "+", zero gets two spaces in
            ' place of a sign, and a negative value keeps the minus from formatting. With DecTol
            ' 3, 0.021 gives "+0.021", 0 gives "  0.000" and -0.013 gives "-0.013".
            If UpperDouble > 0 Then
                UpperTolerance = "+" & FormatValue(UpperDouble, DecTol)
            ElseIf UpperDouble = 0 Then
                UpperTolerance = "  " & FormatValue(0, DecTol)
            Else
                UpperTolerance = FormatValue(UpperDouble, DecTol)
            End If

            If LowerDouble > 0 Then
                LowerTolerance = "+" & FormatValue(LowerDouble, DecTol)
            ElseIf LowerDouble = 0 Then
                LowerTolerance = "  " & FormatValue(0, DecTol)
            Else
                LowerTolerance = FormatValue(LowerDouble, DecTol)
            End If

            ' Limits are the nominal value plus each deviation: BaseValue 25 with deviations 0.021
            ' and -0.013 and DecLimit 3 gives "25.021" and "24.987".
            If bAngular Then
                UpperLimit = FormatValue(BaseValue + UpperDouble, DecLimit) + "°"
                LowerLimit = FormatValue(BaseValue + LowerDouble, DecLimit) + "°"
            Else
                UpperLimit = FormatValue(BaseValue + UpperDouble, DecLimit)
                LowerLimit = FormatValue(BaseValue + LowerDouble, DecLimit)
            End If
        Else
            'There are three possible error messages
            'Error, Code will update classes or tolerances
            '"Class or tolerance" / nominal value(Win tolerances)
            TolClass = FoundClass
            ' With no class, both helper texts at "E" means no tolerance text was found, which
            ' gives the fixed "UPDATE" message. Otherwise the raw texts are shown after the
            ' nominal value; BaseValue.ToString uses the current culture and no fixed number of
            ' decimals.
            If TolClass = "" Then
                If UpperTolerance = "E" And LowerTolerance = "E" Then
                    'Error, only the dimension value is returned
                    'Code will update tolerances next time the same model is opened
                    ErrMessage = "UPDATE"
                Else
                    'No Class or Tolerance found. Report Dimension value and tolerances
                    ErrMessage = ConvertMessage & BaseValue.ToString & " ( " & UpperTolerance & " , " & LowerTolerance & " )"
                End If
            Else
                'Report Dimension value and tolerance class
                ErrMessage = ConvertMessage & BaseValue.ToString & " ( " & TolClass & " )"
            End If
        End If

        ' True is returned whether or not the tolerances were parsed; ErrMessage is empty only
        ' when they were.
        Return True

    End Function


    ''' <summary>
    ''' Reads the nominal value and tolerance deviations of a linear dimension; DimValue is Value
    ''' times 1000, so 0.025 gives 25. It returns True only when a tolerance text was found and
    ''' parsed, and then UpperTol and LowerTol hold deviations from DimValue and the text outputs
    ''' are cleared. On False the text outputs keep the raw or "E" texts for the caller's message,
    ''' and TolClass holds any class string read.
    ''' </summary>
    Private Function GetDimTolerances(ByVal SEDim As SolidEdgeFrameworkSupport.Dimension, _
                                     ByVal ClassReadmode As ToleranceClassReadMode, _
                                     ByVal ReadUnitTol As Boolean, _
                                     ByRef DimValue As Double, _
                                     ByRef TolClass As String, _
                                     ByRef UpperTol As Double, _
                                     ByRef LowerTol As Double, _
                                     ByRef UpperTolText As String, _
                                     ByRef LowerTolText As String) As Boolean

        'Reads the Dimension Value, the tolerance class or tolerances for all actual available
        'calculated dimension types (bAngular is false)
        Dim ClassFits As SEClassFits = Nothing
        DimValue = SEDim.Value * 1000
        TolClass = ""
        UpperTolText = ""
        LowerTolText = ""
        Dim UpperDouble As Double
        Dim LowerDouble As Double
        Dim bFailed As Boolean
        Dim bParseFailed As Boolean

        Dim UpperTolString As String = ""
        Dim LowerTolString As String = ""

        GetDimTolerances = False

        ' With standard fits, GetFitTolerance receives the nominal value, the class string and the
        ' two text outputs. Display types not listed here leave both texts empty, which the check
        ' below treats as no tolerance.
        If SEDim.UseStandardLimitAndFitTolerance Then
            'Tolerance class required
            Select Case SEDim.DisplayType
                Case DDTTolerance, DDTClassfit, DDTLimits, DDTClassAndTolerance, DDTClassAndLimits
                    'Read class and find tolerances
                    TolClass = SEDim.PrimaryToleranceSymbol
                    ClassFits = New SEClassFits
                    ClassFits.FitsFileName = SE_ClassesFile
                    bFailed = Not ClassFits.GetFitTolerance(DimValue, TolClass, UpperTolText, LowerTolText)
                    ClassFits = Nothing
                Case DDTHoleShaft, DDTHoleShaftAndToleraces, DDTHoleShaftTolerancesOnly
                    'Get the hole or shaft class and find the tolerances
                    ClassFits = New SEClassFits
                    ClassFits.FitsFileName = SE_ClassesFile
                    ' Only this choice between the hole and the shaft class string depends on
                    ' ClassReadmode.
                    If ClassReadmode = ToleranceClassReadMode.ReadTolOrHole Then
                        'Try hole class first
                        TolClass = SEDim.HoleClassString
                        'Find tolerance according to hole
                        bFailed = Not ClassFits.GetFitTolerance(DimValue, TolClass, UpperTolText, LowerTolText)
                    ElseIf ClassReadmode = ToleranceClassReadMode.ReadShaft Then
                        'Try shaft class first
                        TolClass = SEDim.ShaftClassString
                        'Find tolerance according to shaft
                        bFailed = Not ClassFits.GetFitTolerance(DimValue, TolClass, UpperTolText, LowerTolText)
                    End If
                    ClassFits = Nothing
            End Select
            UpperTolString = UpperTolText
            LowerTolString = LowerTolText
        Else
            'Manual tolerances, no class required
            Select Case SEDim.DisplayType
                ' CorrectSigns adds a minus to an unsigned lower manual tolerance, so "0.1"
                ' becomes "-0.1". Unit tolerances and limits have their units stripped instead and
                ' are not sign-corrected.
                Case DDTTolerance
                    'Get Manually entered tolerances (default)
                    GetPrimaryTolerances(SEDim, UpperTolText, LowerTolText)
                    UpperTolString = UpperTolText
                    LowerTolString = LowerTolText
                    CorrectSigns(UpperTolString, LowerTolString)
                Case DDTUnitTolerance
                    'Get manually entered unit tolerances (skipped in default installation)
                    If ReadUnitTol Then
                        GetPrimaryTolerances(SEDim, UpperTolText, LowerTolText)
                        RemoveTrailingUnits(UpperTolText, LowerTolText)
                        UpperTolString = UpperTolText
                        LowerTolString = LowerTolText
                    Else
                        ' Without ReadUnitTol, the working strings become "E" while the texts stay
                        ' empty; the check below turns this into no tolerance and a False return.
                        UpperTolString = "E"
                        LowerTolString = "E"
                    End If
                Case DDTLimits
                    'Get manually entered limits (skipped in default installation)
                    If ReadUnitTol Then
                        GetPrimaryTolerances(SEDim, UpperTolText, LowerTolText)
                        RemoveTrailingUnits(UpperTolText, LowerTolText)
                        UpperTolString = UpperTolText
                        LowerTolString = LowerTolText
                    Else
                        UpperTolString = "E"
                        LowerTolString = "E"
                    End If
                ' Without standard fits, a class fit still looks up PrimaryToleranceSymbol in the
                ' fits file.
                Case DDTClassfit
                    'Get tolerance class and classes table(default installation). Manual tolerances + units are not supported
                    'classes are used only for linear dimensions
                    ClassFits = New SEClassFits
                    ClassFits.FitsFileName = SE_ClassesFile

                    bFailed = Not ClassFits.GetFitTolerance(DimValue, SEDim.PrimaryToleranceSymbol, UpperTolText, LowerTolText)
                    TolClass = SEDim.PrimaryToleranceSymbol
                    ClassFits = Nothing
                    UpperTolString = UpperTolText
                    LowerTolString = LowerTolText
                Case DDTClassAndTolerance
                    'Class and manual tolerances and units are not supported
                    TolClass = SEDim.PrimaryToleranceSymbol
                    'Get the manual tolerance (intference fits only, all other are ignored)
                    GetPrimaryTolerances(SEDim, UpperTolText, LowerTolText)
                    UpperTolString = UpperTolText
                    LowerTolString = LowerTolText
                    CorrectSigns(UpperTolString, LowerTolString)
                ' Any other display type returns with "E" texts and no class, which the caller
                ' reports as "UPDATE".
                Case Else
                    '8 basic and blank
                    '12 general callout
                    'Most likely an old style drawing with pseudo fits(not anymore supported)
                    UpperTolText = "E"
                    LowerTolText = "E"
                    Return False
            End Select
        End If

        'Check if there is a tolerance.

        If UpperTolText = Nothing Or UpperTolString = "E" Then
            UpperTolString = "-"
            UpperTolText = "E"
        End If

        If LowerTolText = Nothing Or LowerTolString = "E" Then
            LowerTolString = "-"
            LowerTolText = "E"
        End If

        ' With both sides missing, a class that was read is reported by the caller; without a
        ' class both texts are "E" and the caller reports "UPDATE".
        If UpperTolString = "-" And LowerTolString = "-" Then
            'No tolerance, but found a class
            'No class is accepted if no nominal value or no tolerance
            Return False
        End If

        'Process the unit/character based tolerances. The return value is a nominal value including the tolerances
        bParseFailed = ParseTolerances(UpperTolString, LowerTolString, UpperDouble, LowerDouble)
        If bParseFailed = False Then
            'Class found, tolerance also found, clear the text (for ReadTolOrHole)
            UpperTolText = ""
            LowerTolText = ""
            ' Taken as a whole this is true when standard fits are on or the display type is a
            ' class fit, with or without tolerance.
            If SEDim.UseStandardLimitAndFitTolerance Or _
            (SEDim.UseStandardLimitAndFitTolerance = False And (SEDim.DisplayType = DDTClassAndTolerance Or SEDim.DisplayType = DDTClassfit)) Then
                If SEDim.UseStandardLimitAndFitTolerance And SEDim.DisplayType = DDTClassAndTolerance Then
                    'This is an intereference fit
                    If UpperDouble > DimValue / 2 Then
                        UpperTol = System.Math.Round(Math.Abs(UpperDouble) - DimValue, 5)
                        LowerTol = System.Math.Round(Math.Abs(LowerDouble) - DimValue, 5)
                    Else
                        UpperTol = UpperDouble
                        LowerTol = LowerDouble
                    End If
                ElseIf SEDim.DisplayType = DDTClassAndLimits And UpperDouble > DimValue / 2 Then
                    'Class and limits
                    UpperTol = System.Math.Round(UpperDouble - DimValue, 3)
                    LowerTol = System.Math.Round(LowerDouble - DimValue, 3)
                Else
                    'Class only or class and warning
                    UpperTol = UpperDouble
                    LowerTol = LowerDouble
                End If
            Else
                ' Manual tolerances carry no class, so any class string read is cleared.
                TolClass = ""
                'No Tolerances or Limits available, nominal value is handled below
                If SEDim.DisplayType = DDTLimits Then
                    If UpperDouble > DimValue / 2 Then
                        UpperTol = System.Math.Round(UpperDouble - DimValue, 3)
                        LowerTol = System.Math.Round(LowerDouble - DimValue, 3)
                    Else
                        UpperTol = UpperDouble
                        LowerTol = LowerDouble
                    End If
                Else
                    UpperTol = UpperDouble
                    LowerTol = LowerDouble
                End If
            End If
        Else
            'Lookup failed or no class is available, tolerance1/2 is not available or not allowed (limits)
            TolClass = SEDim.PrimaryToleranceSymbol
        End If

        'Normal return
        Return Not bParseFailed
    End Function

    ''' <summary>
    ''' Angular counterpart of GetDimTolerances. It reads only manual tolerances, unit tolerances
    ''' and limits, and returns True only when a tolerance text was parsed. When the display type is
    ''' rejected, DimValue is left unchanged, so the caller's BaseValue stays 0.
    ''' </summary>
    Private Function GetDimAngularTolerances(ByVal SEDim As SolidEdgeFrameworkSupport.Dimension, _
                                            ByVal ReadUnitTol As Boolean, _
                                            ByRef DimValue As Double, _
                                            ByRef UpperTol As Double, _
                                            ByRef LowerTol As Double, _
                                            ByRef UpperTolText As String, _
                                            ByRef LowerTolText As String) As Boolean

        'Syntax and arguments same as for GetDimTolerances
        UpperTolText = ""
        LowerTolText = ""
        Dim UpperDouble As Double
        Dim LowerDouble As Double
        Dim bParseFailed As Boolean

        Dim UpperTolString As String = ""
        Dim LowerTolString As String = ""


        ' With standard fits nothing is read, both texts stay empty, and the missing-tolerance
        ' check below returns False unless the units check returns first.
        If SEDim.UseStandardLimitAndFitTolerance Then
            'no Fits for angular Dimensions
        Else
            Select Case SEDim.DisplayType
                Case DDTTolerance
                    'Get Manually entered tolerances (default)
                    GetPrimaryTolerances(SEDim, UpperTolText, LowerTolText)
                    UpperTolString = UpperTolText
                    LowerTolString = LowerTolText
                    CorrectSigns(UpperTolString, LowerTolString)
                Case DDTUnitTolerance
                    'Get manually entered unit tolerances (skipped in default installation)
                    If ReadUnitTol Then
                        GetPrimaryTolerances(SEDim, UpperTolText, LowerTolText)
                        RemoveTrailingUnits(UpperTolText, LowerTolText)
                        UpperTolString = UpperTolText
                        LowerTolString = LowerTolText
                    Else
                        UpperTolString = "E"
                        LowerTolString = "E"
                    End If
                Case DDTLimits
                    'Get manually entered limits (skipped in default installation)
                    If ReadUnitTol Then
                        GetPrimaryTolerances(SEDim, UpperTolText, LowerTolText)
                        RemoveTrailingUnits(UpperTolText, LowerTolText)
                        UpperTolString = UpperTolText
                        LowerTolString = LowerTolText
                    Else
                        UpperTolString = "E"
                        LowerTolString = "E"
                    End If
                Case Else
                    'default
                    'class codes are not read for angular dimensions
                    UpperTolText = "E"
                    LowerTolText = "E"
                    'Classes, basic, nominal and undefined (e.g. 15)
                    Return False
            End Select
        End If

        'Check if there is a tolerance.
        If SEDim.Style.AngularUnits = 2 Then
            'This is a revolutions dimension
            'The code cannot report tolerances or values
            DimValue = 0
            ' All three numeric outputs are zeroed before returning False, whatever tolerance
            ' texts were read above.
            UpperTol = 0
            LowerTol = 0
            Return False
        Else
            ' Converts radians to degrees: a Value of π/4 gives 45.
            DimValue = SEDim.Value * 180 / Math.PI
            If UpperTolText = Nothing Or UpperTolString = "E" Then
                UpperTolString = "-"
                UpperTolText = "E"
            End If

            If LowerTolText = Nothing Or LowerTolString = "E" Then
                LowerTolString = "-"
                LowerTolText = "E"
            End If

            ' As in the linear case, both sides missing gives False, and a single missing side
            ' parses as zero.
            If UpperTolString = "-" And LowerTolString = "-" Then
                'No tolerance, but found a class
                'No class is accepted if no nominal value or no tolerance
                Return False
            End If

            'Process the unit/character based tolerances
            bParseFailed = ParseTolerances(UpperTolString, LowerTolString, UpperDouble, LowerDouble)
            If bParseFailed = False Then
                'Dimension with tolerances, no tolerances only or no limits only
                If SEDim.DisplayType = DDTLimits Then
                    ' Limits are taken as absolute angles when the upper value exceeds half the
                    ' nominal: with nominal 30, limits 30.5 and 29.5 become 0.5 and -0.5, rounded
                    ' to 3 decimals.
                    If UpperDouble > DimValue / 2 Then
                        UpperTol = System.Math.Round(UpperDouble - DimValue, 3)
                        LowerTol = System.Math.Round(LowerDouble - DimValue, 3)
                    Else
                        UpperTol = UpperDouble
                        LowerTol = LowerDouble
                    End If
                Else
                    'limits only or class and warning
                    UpperTol = UpperDouble
                    LowerTol = LowerDouble
                End If
            End If

            'Normal return
            Return Not bParseFailed
        End If
    End Function

    ''' <summary>
    ''' Builds a custom format with DecimalPlaces zeros after the point; 3 gives "{0:0.000}", so 2.5
    ''' formats as "2.500". Rounding and the decimal separator follow String.Format with the current
    ''' culture. A negative DecimalPlaces makes StringBuilder.Insert throw.
    ''' </summary>
    Private Function FormatValue(ByVal Value As Double, ByVal DecimalPlaces As Integer) As String
        Dim Places As New System.Text.StringBuilder("")
        Places = Places.Insert(0, "0", DecimalPlaces)
        Dim FormatCodes As String = "{0:0." & Places.ToString & "}"
        FormatValue = String.Format(FormatCodes, Value)
    End Function

    Private Function ParseTolerances(ByVal UpperTol As String, _
                                     ByVal LowerTol As String, _
                                     ByRef UpperValue As Double, _
                                     ByRef LowerValue As Double) As Boolean

        ' Each text has its commas turned into points and is parsed with the en-US culture, so
        ' "+0,021" and "+0.021" both give 0.021 whatever the machine's culture.
        Dim CultureENGLISH As New CultureInfo("en-US")
        Dim bUpperFailed As Boolean
        Dim bLowerFailed As Boolean

        ' Returns True on failure, the reverse of the helpers that call it.
        ParseTolerances = False

        'Upper
        If UpperTol = "-" Then
            UpperValue = 0
        Else
            Dim s As String = UpperTol
            If s.Contains(",") Then
                s = s.Replace(",", ".")
            End If
            Dim ParsedValue As Double
            Dim bParsed As Boolean = Double.TryParse(s, Globalization.NumberStyles.Number, CultureENGLISH, ParsedValue)
            If bParsed = True Then
                UpperValue = ParsedValue
            Else
                UpperValue = 0
                bUpperFailed = True
            End If
        End If

        'Lower
        If LowerTol = "-" Then
            LowerValue = 0
        Else
            Dim s As String = LowerTol
            If s.Contains(",") Then
                s = s.Replace(",", ".")
            End If
            Dim ParsedValue As Double
            Dim bParsed As Boolean = Double.TryParse(s, Globalization.NumberStyles.Number, CultureENGLISH, ParsedValue)
            ' The lower value is taken only if the upper one parsed; when the upper fails, the
            ' lower is also set to 0 and marked failed.
            If bUpperFailed = False And bParsed Then
                LowerValue = ParsedValue
            Else
                LowerValue = 0
                bLowerFailed = True
            End If
        End If

        'Error flag
        ParseTolerances = bUpperFailed Or bLowerFailed
    End Function

    ''' <summary>
    ''' Only the lower text changes: an unsigned lower value gets a leading minus, so "0.013"
    ''' becomes "-0.013", and an empty text becomes "-", which ParseTolerances reads as missing.
    ''' </summary>
    Private Sub CorrectSigns(ByRef WorkUpper As String, ByRef WorkLower As String)
        If WorkLower.StartsWith("+") Or WorkLower.StartsWith("-") Then
        Else
            WorkLower = "-" & WorkLower
        End If
    End Sub

    ''' <summary>
    ''' Copies the primary upper and lower tolerance texts from the dimension and turns a null text
    ''' into an empty string, so the string calls that follow never receive Nothing.
    ''' </summary>
    Private Sub GetPrimaryTolerances(ByVal SEDim As SolidEdgeFrameworkSupport.Dimension, ByRef UpperTolText As String, ByRef LowerTolText As String)

        If String.IsNullOrEmpty(SEDim.PrimaryUpperTolerance) Then
            UpperTolText = ""
        Else
            UpperTolText = SEDim.PrimaryUpperTolerance
        End If
        If String.IsNullOrEmpty(SEDim.PrimaryLowerTolerance) Then
            LowerTolText = ""
        Else
            LowerTolText = SEDim.PrimaryLowerTolerance
        End If
    End Sub

    ''' <summary>
    ''' A trailing " mm" is removed and a "?" put in front, so "0.1 mm" becomes "?0.1", which
    ''' ParseTolerances does not parse as a number. A trailing degree sign is removed alone, so
    ''' "0.5°" becomes "0.5" and parses normally.
    ''' </summary>
    Private Sub RemoveTrailingUnits(ByRef UpperTolText As String, ByRef LowerTolText As String)
        If UpperTolText.EndsWith(" mm") Then
            UpperTolText = "?" + UpperTolText.Substring(0, UpperTolText.Length - 3)
        End If
        If LowerTolText.EndsWith(" mm") Then
            LowerTolText = "?" + LowerTolText.Substring(0, LowerTolText.Length - 3)
        End If
        If UpperTolText.EndsWith("°") Then
            UpperTolText = UpperTolText.Substring(0, UpperTolText.Length - 1)
        End If
        If LowerTolText.EndsWith("°") Then
            LowerTolText = LowerTolText.Substring(0, LowerTolText.Length - 1)
        End If
    End Sub
End Module
