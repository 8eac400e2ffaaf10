Imports System.Globalization
Imports System.IO

''' <summary>
''' Looks up ISO 286 class-fit deviations in the host's class-fit file (path from the Solid Edge
''' global parameter seApplicationGlobalClassFit). The file has one line per class and size range,
''' "class;over;upto;upper;lower" with the deviations in micrometres; lines starting with "#" are
''' comments.
''' </summary>
Friend Class SEClassFits

    Public Property FitsFileName As String

    ''' <summary>
    ''' Nominal in mm. A range matches when over &lt; Nominal &lt;= upto, the class is matched
    ''' case-sensitively. UpperTol and LowerTol come back in mm with an explicit sign and a dot,
    ''' e.g. "+0.021", "0", "-0.0065", so SE_Dimensions.ParseTolerances reads them as deviations in
    ''' the unit of DimValue. Returns False (and empty texts) for an unknown class, a nominal out of
    ''' range or a missing file.
    ''' </summary>
    Public Function GetFitTolerance(ByVal Nominal As Double, ByVal FitClass As String, _
                                    ByRef UpperTol As String, ByRef LowerTol As String) As Boolean
        UpperTol = ""
        LowerTol = ""
        If Not File.Exists(FitsFileName) Then Return False

        ' Nominal comes from metres * 1000; rounding keeps e.g. 30.000000000000004 in its range.
        Nominal = Math.Round(Nominal, 6)
        For Each Line As String In File.ReadAllLines(FitsFileName)
            If Line.StartsWith("#") Then Continue For
            Dim Fields() As String = Line.Split(";"c)
            If Fields.Length < 5 OrElse Fields(0) <> FitClass Then Continue For
            If Nominal > Val(Fields(1)) And Nominal <= Val(Fields(2)) Then
                UpperTol = MicronsToMM(Fields(3))
                LowerTol = MicronsToMM(Fields(4))
                Return True
            End If
        Next
        Return False
    End Function

    Private Function MicronsToMM(ByVal Microns As String) As String
        Return (Val(Microns) / 1000).ToString("+0.0###;-0.0###;0", CultureInfo.InvariantCulture)
    End Function

End Class
