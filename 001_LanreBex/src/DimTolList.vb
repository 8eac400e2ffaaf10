Imports System.Globalization

''' <summary>One row of the fit table.</summary>
Friend Class DimTolInfo
    Public Property DimValue As Double
    Public Property DimDisplayValue As String = ""
    Public Property TolClass As String = ""
    Public Property UpperTolerance As String = ""
    Public Property LowerTolerance As String = ""
    Public Property UpperDim As String = ""
    Public Property LowerDim As String = ""
End Class

''' <summary>
''' The rows BuildToleranceList collects. The key starts with the nominal value in fixed width, so
''' its ordinal string order is the order of nominal size, then class, then deviations; a
''' repeated key stays one row.
''' </summary>
Friend Class DimTolList
    Public ReadOnly Property TolList As New Dictionary(Of String, DimTolInfo)

    Public Sub Add(ByVal Info As DimTolInfo)
        Dim Key As String = String.Format(CultureInfo.InvariantCulture, "{0:000000.000000} {1} {2} {3}",
                                          Info.DimValue, Info.TolClass, Info.UpperTolerance, Info.LowerTolerance)
        If Not TolList.ContainsKey(Key) Then TolList.Add(Key, Info)
    End Sub
End Class
