' Provides tolerance-based comparisons of doubles for Point2D and Area2D: membership in an
' interval widened by the tolerance, and near equality.
Namespace VALRETIAMath

    Public Module MathExt

        Public Function IsInIntervall(ByVal Number As Double, _
                                   ByVal Min As Double, ByVal Max As Double, _
                                   ByVal CompareTolerance As Double) As Boolean

            ' For Min 0, Max 1 and tolerance 1E-07, the value 1.00000005 passes but 1.1 fails.
            Dim t As Double = Max - Number
            If t > 0.0 Then
                t = Number - Min
                If t > 0.0 Then
                    Return True
                Else
                    Return Math.Abs(t) < CompareTolerance
                End If
            Else
                Return Math.Abs(t) < CompareTolerance
            End If
        End Function

        Public Function EqualWithTolerance(ByVal Val1 As Double, ByVal Val2 As Double, _
                                   ByVal CompareTolerance As Double) As Boolean

            Return Math.Abs(Val1 - Val2) < CompareTolerance
        End Function

    End Module 'MathExt

End Namespace
