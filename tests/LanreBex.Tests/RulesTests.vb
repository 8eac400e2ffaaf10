Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports SolidEdgeDraft
Imports SolidEdgeFrameworkSupport
Imports LanreBex.Geometry

''' <summary>
''' Tests for reading tolerances from dimensions, class-fit lookups, frame and area geometry, option
''' profiles, sheet table attributes and the row list. Each test starts from TestBase's temp profile
''' and invariant culture.
''' </summary>
Public Class RulesTests
    Inherits TestBase

    ''' <summary>
    ''' The class-fit table is read from ClassFits.txt in the folder of the assembly that defines
    ''' DrawingFile, so the tests need that file copied next to the build output.
    ''' </summary>
    Private Shared ReadOnly ClassFitsFile As String = Path.Combine(Path.GetDirectoryName(GetType(DrawingFile).Assembly.Location), "ClassFits.txt")

    ''' <summary>A dimension; Fit "H7" is a standard fit, "H7/k6" a hole and shaft fit.</summary>
    Private Shared Function Dm(ByVal Value As Double, ByVal Type As Integer, ByVal Display As Integer, Optional ByVal Fit As String = "",
                               Optional ByVal Up As String = "", Optional ByVal Lo As String = "", Optional ByVal Texts As String = "") As Dimension
        ' "H7/k6" splits into {"H7","k6"}, giving the hole class H7 and shaft class k6. "H7" gives
        ' {"H7"}, so both classes are H7. An empty Fit gives {""}, which leaves every class empty
        ' and turns standard fits off.
        Dim Cls() As String = Fit.Split("/"c)
        Dim D As New Dimension With {.Value = Value, .DimensionType = Type, .DisplayType = CType(Display, DimDispTypeConstants),
            .UseStandardLimitAndFitTolerance = Fit <> "", .PrimaryToleranceSymbol = Cls(0), .HoleClassString = Cls(0),
            .ShaftClassString = Cls.Last, .PrimaryUpperTolerance = Up, .PrimaryLowerTolerance = Lo}
        ' Each "|"-separated piece becomes one display text. For example, "25|Ø25" adds two texts,
        ' and an empty Texts still adds one empty text.
        D.DisplayData.Texts.AddRange(Texts.Split("|"c))
        Return D
    End Function

    ''' <summary>GetDimTolStrings3 as "value|class|upper|lower|max|min|message"; "-" when skipped.</summary>
    Private Shared Function Tol(ByVal D As Dimension, Optional ByVal Filter As Integer = 1, Optional ByVal Shaft As Boolean = False,
                                Optional ByVal UseDisplay As Boolean = True, Optional ByVal ReadUnit As Boolean = True) As String
        Dim V, C, U, L, UL, LL, E As String
        ' The class-fit file is a shared setting on SE_Dimensions, so it is set again before every
        ' call rather than once per test.
        SE_Dimensions.SE_ClassesFile = ClassFitsFile
        ' The seven strings are ByRef outputs that GetDimTolStrings3 fills. A False result means
        ' the dimension was skipped, which these tests show as "-".
        If Not SE_Dimensions.GetDimTolStrings3(D, Filter, If(Shaft, 1, 0), "Err ", 2, 3, 3, V, UseDisplay, ReadUnit, C, U, L, UL, LL, E) Then Return "-"
        ' Empty outputs still keep their place. A manual tolerance with no class therefore reads
        ' "60||+0.100|...".
        Return String.Join("|", V, C, U, L, UL, LL, E)
    End Function

    <Fact>
    Public Sub DimTolStringsReadFitClasses()
        Dim Fit25 As Dimension = Dm(0.025, 4, 3, "H7", Texts:="25|Ø25")
        ' H7 at 25 gives deviations +0.021 and 0, so the limits are 25 + 0.021 = 25.021 and 25 + 0
        ' = 25.000.
        Assert.Equal("Ø25|H7|+0.021|  0.000|25.021|25.000|", Tol(Fit25))
        ' Without display texts, the nominal comes from Value and is written with two decimals, so
        ' 0.025 reads 25.00.
        Assert.Equal("25.00|H7|+0.021|  0.000|25.021|25.000|", Tol(Fit25, UseDisplay:=False))
        Fit25.Style.AutoSuppressDiameter = True
        ' With the diameter suppressed in the style, the expected value is the text without Ø.
        Assert.Equal("25|H7|+0.021|  0.000|25.021|25.000|", Tol(Fit25))
        ' Class and limits (11) takes the same deviations from the class-fit file.
        Assert.Equal("Ø25|H7|+0.021|  0.000|25.021|25.000|", Tol(Dm(0.025, 4, 11, "H7", Texts:="25|Ø25")))
        ' Z9 has no entry in the class-fit file. The deviations read "E", the limits "?", and the
        ' message starts with the "Err " prefix passed in, followed by the nominal and class.
        Assert.Equal("Ø25|Z9|E|E|?|?|Err 25 ( Z9 )", Tol(Dm(0.025, 4, 3, "Z9", Texts:="25|Ø25")))
        ' Hole and shaft: the read mode picks the class.
        Dim HoleShaft As Dimension = Dm(0.04, 1, 10, "H7/k6", Texts:="40")
        Assert.Equal("40|H7|+0.025|  0.000|40.025|40.000|", Tol(HoleShaft))
        ' With Shaft set, the shaft part k6 is looked up instead of H7, giving +0.018/+0.002 and
        ' limits 40.018/40.002.
        Assert.Equal("40|k6|+0.018|+0.002|40.018|40.002|", Tol(HoleShaft, Shaft:=True))
        ' Shaft mode needs a fit; nominal, callout and zero-width dimensions carry nothing.
        Assert.Equal("-", Tol(Dm(0.06, 1, 2, Up:="0.1", Lo:="0.1"), Shaft:=True))
        Assert.Equal("-", Tol(Dm(0.1, 1, 1)))
        Assert.Equal("-", Tol(Dm(0.025, 4, 12, "H7")))
        Assert.Equal("-", Tol(Dm(0, 8, 2, Up:="0.1", Lo:="0.1")))
        ' Filters: only classes, only tolerances.
        Assert.Equal("-", Tol(Dm(0.06, 1, 2, Up:="0.1", Lo:="0.1", Texts:="60"), Filter:=2))
        ' Filter 3 drops a fit dimension, while Filter 2 keeps it (see the next line) and drops
        ' the manual tolerance above. Filter 2 thus keeps classes and Filter 3 keeps tolerances.
        Assert.Equal("-", Tol(Dm(0.025, 4, 3, "H7", Texts:="25|Ø25"), Filter:=3))
        Assert.Equal("Ø25|H7|+0.021|  0.000|25.021|25.000|", Tol(Dm(0.025, 4, 3, "H7", Texts:="25|Ø25"), Filter:=2))
    End Sub

    <Fact>
    Public Sub DimTolStringsReadManualTolerancesLimitsAndAngles()
        ' Manual tolerances: an unsigned lower one is negative; commas are read as dots.
        Assert.Equal("60||+0.100|-0.050|60.100|59.950|", Tol(Dm(0.06, 1, 2, Up:="+0.1", Lo:="0.05", Texts:="60")))
        ' "0,1" and "+0,02" parse as 0.1 and 0.02. An explicit plus sign keeps the lower deviation
        ' positive, so the minimum becomes 60.020.
        Assert.Equal("60||+0.100|+0.020|60.100|60.020|", Tol(Dm(0.06, 1, 2, Up:="0,1", Lo:="+0,02", Texts:="60"), Filter:=3))
        ' A missing lower tolerance counts as zero, so the minimum equals the nominal.
        Assert.Equal("60||+0.100|  0.000|60.100|60.000|", Tol(Dm(0.06, 1, 2, Up:="0.1", Texts:="60")))
        ' Unparsable input is echoed unchanged, the limits become "?", and the message lists both
        ' raw values.
        Assert.Equal("60||abc|0.1|?|?|Err 60 ( abc , 0.1 )", Tol(Dm(0.06, 1, 2, Up:="abc", Lo:="0.1", Texts:="60")))
        Dim ClassTol As Dimension = Dm(0.06, 1, 9, Up:="0.03", Lo:="0.01", Texts:="60")
        ClassTol.PrimaryToleranceSymbol = "H8"
        ' The class comes from the tolerance symbol, but the deviations come from the manual
        ' values. The unsigned 0.01 becomes -0.010, giving a minimum of 59.990.
        Assert.Equal("60|H8|+0.030|-0.010|60.030|59.990|", Tol(ClassTol))
        ' Limits (as limits or deviations) and unit tolerances, only when unit tolerances are read.
        Assert.Equal("30.00||+0.020|-0.020|30.020|29.980|", Tol(Dm(0.03, 1, 4, Up:="30.02", Lo:="29.98", Texts:="30")))
        Assert.Equal("30.00||+0.020|-0.010|30.020|29.990|", Tol(Dm(0.03, 1, 4, Up:="0.02", Lo:="-0.01", Texts:="30")))
        ' When unit tolerances are not read, these display types return "E" and "?" with the
        ' message UPDATE, even when display texts exist.
        Assert.Equal("30.00||E|E|?|?|UPDATE", Tol(Dm(0.03, 1, 4, Up:="30.02", Lo:="29.98"), ReadUnit:=False))
        Assert.Equal("60||+0.100|-0.200|60.100|59.800|", Tol(Dm(0.06, 1, 15, Up:="+0.1", Lo:="-0.2", Texts:="60")))
        Assert.Equal("60||E|E|?|?|UPDATE", Tol(Dm(0.06, 1, 15, Up:="+0.1", Lo:="-0.2", Texts:="60"), ReadUnit:=False))
        ' Angles: tolerances and limits in degrees; no classes.
        Dim Angle As Dimension = Dm(Math.PI / 4, 3, 2, Up:="0.5", Lo:="0.5", Texts:="45°")
        ' Value π/4 radians is shown as 45°. The deviations stay in degrees, and the limits carry
        ' the degree sign: 45 ± 0.5 gives 45.500° and 44.500°.
        Assert.Equal("45°||+0.500|-0.500|45.500°|44.500°|", Tol(Angle))
        Assert.Equal("45.00°||+0.500|-0.500|45.500°|44.500°|", Tol(Angle, Filter:=3, UseDisplay:=False))
        Assert.Equal("45.00°||+0.500|-0.500|45.500°|44.500°|", Tol(Dm(Math.PI / 4, 7, 2, Up:="0.5", Lo:="0.5"), UseDisplay:=False))
        ' Limits written with a degree sign, such as "45.5°", still parse and give the same
        ' deviations.
        Assert.Equal("45.00°||+0.500|-0.500|45.500°|44.500°|", Tol(Dm(Math.PI / 4, 3, 4, Up:="45.5°", Lo:="44.5°", Texts:="45°")))
        Assert.Equal("-", Tol(Angle, Filter:=2))
        ' An angle with a fit class is skipped because angles have no classes. The line before
        ' shows that the class-only filter also drops angles.
        Assert.Equal("-", Tol(Dm(Math.PI / 4, 3, 3, "H7", Texts:="45°")))
    End Sub

    <Fact>
    Public Sub ClassFitsLookUpRangeAndClass()
        Dim F As New SEClassFits With {.FitsFileName = ClassFitsFile}
        Dim U As String = Nothing, L As String = Nothing
        ' U and L are shared between calls. A failed lookup must leave them empty, since each "no
        ' " result shows nothing after the prefix.
        Dim Fit = Function(Nominal As Double, Cls As String) If(F.GetFitTolerance(Nominal, Cls, U, L), U & " " & L, "no " & U & L)
        ' 18 is the upper end of the 10..18 range, so that range is inclusive at the top and gives
        ' +0.018.
        Assert.Equal("+0.018 0", Fit(18, "H7"))                   ' upper bound of 10..18
        Assert.Equal("+0.021 0", Fit(18.000001, "H7"))            ' above it: 18..30
        ' 30.000000000000004 lies one rounding step above 30. It must round back into 18..30
        ' rather than fall into the next range.
        Assert.Equal("+0.021 0", Fit(30.000000000000004, "H7"))   ' rounded into 18..30
        Assert.Equal("+0.0065 -0.0065", Fit(25, "js6"))
        Assert.Equal("no ", Fit(0, "H7"))
        ' 0 lies below the first range and 500.1 above the last, so both find nothing.
        Assert.Equal("no ", Fit(500.1, "H7"))
        Assert.Equal("0 -0.021", Fit(25, "h7"))                   ' classes are case-sensitive
        Assert.Equal("no ", Fit(25, "h5"))
        F.FitsFileName = "missing.txt"
        ' A fits file that cannot be found gives no tolerance instead of an error.
        Assert.Equal("no ", Fit(25, "H7"))
    End Sub

    Private Shared Function Line(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Line2d
        Return New Line2d With {.X1 = X1, .Y1 = Y1, .X2 = X2, .Y2 = Y2}
    End Function

    <Fact>
    Public Sub DrawingRectTakesInnerLongBorderLines()
        Dim Lines As New Lines2d
        ' Outer and inner frame, a short line, a slanted one.
        Lines.All.AddRange({Line(0, 0, 0.42, 0), Line(0.02, 0.01, 0.41, 0.01), Line(0.41, 0.287, 0.02, 0.287), Line(0.42, 0.297, 0, 0.297),
                            Line(0.02, 0.01, 0.02, 0.287), Line(0.41, 0.287, 0.41, 0.01), Line(0.1, 0.1, 0.3, 0.1), Line(0.03, 0.02, 0.4, 0.28)})
        Dim R As Area2D = GetDrawingRect(Lines, 0.42, 0.297)
        Assert.Equal("0.02 0.01 0.41 0.287", String.Join(" ", R.XMin, R.YMin, R.XMax, R.YMax))
        ' A missing side gives no frame.
        Lines.All.RemoveAt(5)
        Assert.Null(GetDrawingRect(Lines, 0.42, 0.297))
    End Sub

    <Fact>
    Public Sub AreasIntersectOnlyWhenTheyOverlap()
        Dim A As New Area2D(0, 0, 1, 1)
        Assert.True(A.AreaIntersects(New Area2D(0.5, 0.5, 2, 2)))
        Assert.True(A.AreaIntersects(New Area2D(0.2, 0.2, 0.3, 0.3)))
        ' Touching at x = 1 shares no area. An overlap of 0.00000005 also counts as none because
        ' it falls within the comparison tolerance.
        Assert.False(A.AreaIntersects(New Area2D(1, 0, 2, 1)))              ' shared edge
        Assert.False(A.AreaIntersects(New Area2D(0.99999995, 0, 2, 1)))     ' within the tolerance
        Assert.False(A.AreaIntersects(New Area2D(2, 2, 3, 3)))
        ' This rectangle has zero height, so it cannot intersect even though it crosses the area.
        Assert.False(A.AreaIntersects(New SE_TolTabelle.MyRectangle(0, 0.5, 1, 0.5)))   ' a line has no area
        ' A point's place along a line is measured from its start, whichever way the line runs.
        Assert.Equal(0.6, New Point2D(4, 1).ParameterOfPointOnLineFromPointToPoint(New Point2D(10, 0), New Point2D(0, 2)), 9)
    End Sub

    ''' <summary>Option types the tool's own property classes do not have (double and enum: T5).</summary>
    Public Class MoreOptions
        ''' <summary>
        ''' A list, a Single and a Date cover property types beyond the tool's own classes. The
        ''' DisplayName gives the profile entry name, and list items are stored as Paths0, Paths1
        ''' and so on.
        ''' </summary>
        <Category("More"), DisplayName("Paths")> Public Property Paths As New List(Of String) From {"a", "b", "c"}
        <Category("More"), DisplayName("Scale")> Public Property Scale As Single = 0.5F
        <Category("More"), DisplayName("Since")> Public Property Since As Date = #1/2/2003 4:05:06 AM#
    End Class

    <Fact>
    Public Sub OptionsStoreEachTypeInTheProfile()
        Dim O As New ClsOptions
        Dim M As New MoreOptions
        ' With True as the last argument, missing entries are created from the current values.
        ' That is why the defaults appear in the profile just read.
        O.ReadOptionsByObjectProperties(M, ClsOptions.OptionEntry.OptionScope.PrivateOption, True)
        Dim Text As String = File.ReadAllText(Profile)
        For Each Entry In {"Paths0"">a", "Since"">01/02/2003 04:05:06"}
            Assert.Contains("<entry name=""" & Entry & "</entry>", Text)
        Next

        M.Paths = New List(Of String) From {"x", "y"}
        M.Since = #12/31/2020 11:59:58 PM#
        M.Scale = 2.25F
        O.SaveOptionsByObjectProperties(M, ClsOptions.OptionEntry.OptionScope.PrivateOption)
        ' Reading back under de-DE checks that stored numbers and dates do not depend on the
        ' thread culture they are read in.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        ' Read on a later start (defaults created only where missing) and by ReadUserChanges.
        For Each Start In {True, False}
            Dim R As New MoreOptions
            O.ReadOptionsByObjectProperties(R, ClsOptions.OptionEntry.OptionScope.PrivateOption, Start)
            Assert.Equal({"x", "y"}, R.Paths)
            Assert.Equal(#12/31/2020 11:59:58 PM#, R.Since)
            Assert.Equal(2.25F, R.Scale)
        Next
    End Sub

    <Fact>
    Public Sub TablePropertiesRoundTripOnSheet()
        Dim Sh As New Sheet
        Assert.False(TolTableProperties.HasPasTabAttributes(Sh))
        Assert.Null(TolTableProperties.ReadPasTabAttributes(Sh))
        Dim P As New TolTableProperties With {.SelectPos = TolTableProperties.TablePosition.BottomRight, .LineHeight = 0.007,
                                              .Schriftart = "Arial", .TabellenForm = TolTableProperties.TableForm.UpperLower, .RandOffset = 0.001}
        P.SavePasTabAttributes(Sh)
        Assert.True(TolTableProperties.HasPasTabAttributes(Sh))
        Assert.Equal(P.ToXmlString, TolTableProperties.ReadPasTabAttributes(Sh).ToXmlString)

        ' Missing elements keep defaults, unknown ones are skipped; bad XML, an unknown enum name
        ' or a DTD read as Nothing; an empty text as all defaults.
        Dim Stored = Sub(Xml As String) Sh.AttributeSets.Item("PBUSETools").Value("TolTableAttr") = Xml
        Stored("<TolTableProperties><LineHeight>0.009</LineHeight><Colour>red</Colour></TolTableProperties>")
        Dim R As TolTableProperties = TolTableProperties.ReadPasTabAttributes(Sh)
        ' Only LineHeight was given, so SelectPos keeps its TopLeft default, and the unknown
        ' Colour element causes no error.
        Assert.Equal("0.009 TopLeft", R.LineHeight & " " & R.SelectPos.ToString)
        For Each Bad In {"<TolTableProperties><LineHeight>0.009", "<TolTableProperties><SelectPos>Middle</SelectPos></TolTableProperties>",
                         "<!DOCTYPE TolTableProperties [<!ENTITY e 'x'>]><TolTableProperties><Schriftart>&e;</Schriftart></TolTableProperties>"}
            Stored(Bad)
            Assert.Null(TolTableProperties.ReadPasTabAttributes(Sh))
        Next
        Stored("")
        ' An empty stored text reads as a fresh default object instead of Nothing.
        Assert.Equal(New TolTableProperties().ToXmlString, TolTableProperties.ReadPasTabAttributes(Sh).ToXmlString)
        TolTableProperties.ClearPasTabAttributes(Sh)
        Assert.False(TolTableProperties.HasPasTabAttributes(Sh))
    End Sub

    <Fact>
    Public Sub DimTolListKeepsOneRowPerKeyInSizeOrder()
        Dim List As New DimTolList
        ' Six rows are added, but (0.025, "H7") appears twice, so five remain. The same value with
        ' a different class stays a separate row.
        For Each Row In {(2.5, "H7"), (0.025, "H7"), (0.006, "g6"), (0.025, "H7"), (12.5, "h6"), (0.025, "g6")}
            List.Add(New DimTolInfo With {.DimValue = Row.Item1, .TolClass = Row.Item2})
        Next
        ' Sorting by key puts 12.5 after 2.5 and g6 before H7 at 0.025. Key order therefore
        ' follows numeric size first, then class.
        Assert.Equal({"0.006 g6", "0.025 g6", "0.025 H7", "2.5 H7", "12.5 h6"},
                     List.TolList.OrderBy(Function(x) x.Key).Select(Function(x) x.Value.DimValue & " " & x.Value.TolClass))
    End Sub
End Class
