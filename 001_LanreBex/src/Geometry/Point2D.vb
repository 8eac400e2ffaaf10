' Represents a 2D point or vector with mutable x and y. It offers vector arithmetic through
' operators, plus length, normalising, scaling, interpolation, rotation and angle helpers. The
' side-of-line and circle tests build on these: PointPositonToVectorPoint gets an angle from
' LineAngle, and PointPositonToVectorAngle translates and rotates the test point, then reads the
' sign of its y. Comparisons use a tolerance shared by all instances, with MathExt supplying the
' checks and GeometryConstants the result enums.
Imports LanreBex.VALRETIAMath.MathExt
Imports LanreBex.Geometry.GeometryConstants

Namespace Geometry
    Public Class Point2D

        ''' <summary>
        ''' One value for all points; it is read by operator =, LineAngle's zero snapping, and the
        ''' side and circle tests. Area2D's two-point constructor depends on it through =.
        ''' </summary>
        Private Shared _CompTolerance As Double = DEF_TOL

#Region " Point2D Constructors "
        Public Sub New()
            Me.x = 0
            Me.y = 0
        End Sub

        Public Sub New(ByVal dx As Double, ByVal dy As Double)
            Me.x = dx
            Me.y = dy
        End Sub

        Public Sub New(ByVal pPoint As Point2D)
            ' A Nothing argument yields the origin instead of failing.
            If IsNothing(pPoint) Then
                Me.x = 0
                Me.y = 0
            Else
                Me.x = pPoint.x
                Me.y = pPoint.y
            End If
        End Sub
#End Region

        ''Comparison in Operator =(a as Point2D, b As Point2D) uses tolerance
        Public Shared Property CompTolerance() As Double
            Get
                Return _CompTolerance
            End Get
            Set(ByVal value As Double)
                ' Zero resets the tolerance to DEF_TOL, and a negative value is stored as its
                ' magnitude.
                If value = 0.0 Then
                    _CompTolerance = DEF_TOL
                Else
                    _CompTolerance = Math.Abs(value)
                End If
            End Set
        End Property

        Public Property x() As Double
            Get
                Return Me._x
            End Get
            Set(ByVal Value As Double)
                Me._x = Value
            End Set
        End Property

        Public Property y() As Double
            Get
                Return Me._y
            End Get
            Set(ByVal Value As Double)
                Me._y = Value
            End Set
        End Property

        Private _x As Double
        Private _y As Double

        Public Overrides Function ToString() As String
            Return "{" + x.ToString + ":" + y.ToString + "}"
        End Function

        Public Function ToStringFormat(ByVal Format As String) As String
            Return "{" + x.ToString(Format) + ":" + y.ToString(Format) + "}"
        End Function

        Public Function SquaredLength() As Double
            Return ((Me.x * Me.x) + (Me.y * Me.y))
        End Function

        Public Function Length() As Double
            Return Math.Sqrt((Me.x * Me.x) + (Me.y * Me.y))
        End Function

        Public Function Perpendicular() As Point2D
            Return New Point2D(-Me.y, Me.x)
        End Function

        ''' <summary>
        ''' Returns a unit vector as a new point; a zero vector comes back as an unchanged copy, so
        ''' no division by zero occurs.
        ''' </summary>
        Public Function Normalize() As Point2D
            Dim len As Double

            len = Length()

            If len <> 0.0 Then
                Return New Point2D(Me.x / len, Me.y / len)
            Else
                Return New Point2D(Me)
            End If
        End Function

        Public Sub NormalizeMe()
            Dim len As Double

            len = Length()

            ' A zero vector is left as it is.
            If len <> 0.0 Then
                Me.x = Me.x / len
                Me.y = Me.y / len
            End If
        End Sub

        ''' <summary>
        ''' Keeps the direction and sets the length to Newlen; for example (3,4) with Newlen 10
        ''' gives (6,8). A zero vector is returned as an unchanged copy, and Newlen itself is not
        ''' modified.
        ''' </summary>
        Public Function Scale(ByRef Newlen As Double) As Point2D
            Dim len As Double

            len = Length()

            If len <> 0.0 Then
                Return New Point2D(Newlen * Me.x / len, Newlen * Me.y / len)
            Else
                Return New Point2D(Me)
            End If
        End Function

        ''' <summary>
        ''' alpha 0 gives this point, 1 gives Hi and 0.5 the midpoint; values outside 0..1 extend
        ''' along the same line.
        ''' </summary>
        Public Function LinearInterpolatedVector(ByVal Hi As Point2D, ByVal alpha As Double) As Point2D
            Return New Point2D(Me.x + (Hi.x - Me.x) * alpha, _
                            Me.y + (Hi.y - Me.y) * alpha)
        End Function

        Public Function DistanceBetweenPoints(ByRef b As Point2D) As Double
            Dim c1, c2 As Double

            c1 = Me.x - b.x
            c1 = c1 * c1
            c2 = Me.y - b.y
            c2 = c2 * c2
            DistanceBetweenPoints = Math.Sqrt(c1 + c2)
        End Function

        Public Function RotatePoint(ByRef alpha As Double) As Point2D
            Dim SinAlpha, CosAlpha As Double

            SinAlpha = Math.Sin(alpha)
            CosAlpha = Math.Cos(alpha)
            ' Computes (cos·x + sin·y, sin·x − cos·y); with alpha 0 the point (1,2) becomes
            ' (1,−2). PointPositonToVectorAngle relies on the sign of the resulting y.
            RotatePoint = New Point2D((CosAlpha * Me.x) + (SinAlpha * Me.y), _
                       (SinAlpha * Me.x) - (CosAlpha * Me.y))
        End Function

        ''' <summary>
        ''' Gives the direction from this point to p2 as an angle in [0, 2π). Components smaller
        ''' than the tolerance are treated as zero, and coincident points give 0.
        ''' </summary>
        Public Function LineAngle(ByRef p2 As Point2D) As Double
            Dim xpart As Double
            Dim ypart As Double

            xpart = p2.x - Me._x
            ypart = p2.y - Me._y

            If Math.Abs(xpart) < _CompTolerance Then xpart = 0.0
            If Math.Abs(ypart) < _CompTolerance Then ypart = 0.0

            If xpart = 0 And ypart = 0 Then
                Return 0.0
            ElseIf xpart = 0 Then
                Dim alpha As Double = Math.PI / 2
                If ypart < 0 Then alpha = alpha + Math.PI
                Return alpha
            ElseIf ypart = 0 Then
                If xpart >= 0 Then
                    Return 0.0
                Else
                    Return Math.PI
                End If
            Else
                ' Atan only covers (−π/2, π/2), so a negative result is moved up by π, and a
                ' downward vector adds another π. For (−1,−1): Atan 1 = π/4, plus π because ypart
                ' < 0, giving 5π/4. For (1,−1): −π/4, plus π, plus π, giving 7π/4.
                Dim alpha As Double = Math.Atan(ypart / xpart)
                If (alpha < 0) Then alpha = alpha + Math.PI
                If ypart < 0 Then alpha = alpha + Math.PI
                Return alpha
            End If
        End Function

        Public Function PointPositonToVectorAngle(ByRef pTest As Point2D, ByRef alpha As Double) As PointPositionLine
            ' Moves pTest into a frame with this point at the origin and rotates it by alpha. The
            ' result's y within tolerance of zero means on the line, negative means left and
            ' positive means right. Example: this (0,0), alpha 0, pTest (0,1) becomes (0,−1), so
            ' LineLeft.
            Dim test As Point2D = (pTest - Me).RotatePoint(alpha)
            Dim YPart As Double = test.y
            If EqualWithTolerance(YPart, 0.0, _CompTolerance) Then
                Return PointPositionLine.LineOn
            Else
                If YPart < 0.0 Then
                    Return PointPositionLine.LineLeft
                Else
                    Return PointPositionLine.LineRight
                End If
            End If

        End Function

        ''' <summary>
        ''' Locates this point along the segment Q to R using only the axis on which R − Q is
        ''' longer, which keeps the divisor as large as possible. The result is the parameter in
        ''' 0..1 when that coordinate lies between Q and R, −1 when it lies before Q and −2 when it
        ''' lies past R. Example: Q (0,0), R (4,1), this (2,5) uses X and gives 2/4 = 0.5; the Y
        ''' coordinate is not compared.
        ''' </summary>
        Public Function ParameterOfPointOnLineFromPointToPoint(ByRef Q As Point2D, ByRef R As Point2D) As Double

            Dim Vec As Point2D = R - Q
            Dim TestCoord, Ppart, Qpart, Rpart As Double
            Dim BestlinePart As Boolean = (Math.Abs(Vec.x) >= Math.Abs(Vec.y))

            If BestlinePart Then
                Ppart = Me.x
                Qpart = Q.x
                Rpart = R.x
                TestCoord = Vec.x
            Else
                Ppart = Me.y
                Qpart = Q.y
                Rpart = R.y
                TestCoord = Vec.y
            End If
            If TestCoord > 0.0 Then
                If (Ppart - Qpart >= 0.0) And _
                    (Rpart - Ppart >= 0.0) Then
                    Return (Ppart - Qpart) / TestCoord
                ElseIf Ppart - Qpart < 0.0 Then
                    Return -1.0
                Else
                    Return -2.0
                End If
            ElseIf (Ppart - Rpart >= 0.0) And _
                   (Qpart - Ppart >= 0.0) Then
                Return (Ppart - Qpart) / TestCoord
            ElseIf Rpart - Ppart < 0.0 Then
                Return -1.0
            Else
                Return -2.0
            End If


        End Function

        Public Function PointPositonToVectorPoint(ByRef pTest As Point2D, ByRef b As Point2D) As PointPositionLine
            Dim alpha As Double = Me.LineAngle(b)
            PointPositonToVectorPoint = Me.PointPositonToVectorAngle(pTest, alpha)
        End Function

        Public Function PointPositionToCircle(ByRef pTest As Point2D, ByVal dRad As Double) As PointPositionCircle
            Dim dTest As Double
            ' Distance from this centre to pTest minus dRad: within tolerance of zero is on the
            ' circle, negative is inside and positive is outside. Example: centre (0,0), radius 5,
            ' pTest (3,4) gives 5 − 5 = 0, so CircleOn.
            dTest = (pTest - Me).Length - dRad
            If EqualWithTolerance(dTest, 0.0, _CompTolerance) Then
                Return PointPositionCircle.CircleOn
            Else
                If dTest < 0.0 Then
                    Return PointPositionCircle.CircleInside
                Else
                    Return PointPositionCircle.CircleOutside
                End If

            End If
        End Function

        Public Overloads Shared Operator -(ByVal pPoint As Point2D) As Point2D
            Return New Point2D(-pPoint.x, -pPoint.y)
        End Operator

        Public Overloads Shared Operator =(ByVal a As Point2D, ByVal b As Point2D) As Boolean
            ' Points are equal when both coordinates differ by at most the shared tolerance; this
            ' uses <=, unlike the strict < of EqualWithTolerance.
            Return (Math.Abs(a.x - b.x) <= _CompTolerance) And (Math.Abs(a.y - b.y) <= _CompTolerance)
        End Operator

        Public Overloads Shared Operator <>(ByVal a As Point2D, ByVal b As Point2D) As Boolean
            Return Not (a = b)
        End Operator

        Public Overloads Shared Operator +(ByVal a As Point2D, ByVal b As Point2D) As Point2D
            Return New Point2D(a.x + b.x, a.y + b.y)
        End Operator

        Public Overloads Shared Operator -(ByVal a As Point2D, ByVal b As Point2D) As Point2D
            Return New Point2D(a.x - b.x, a.y - b.y)
        End Operator

        Public Overloads Shared Operator *(ByVal a As Point2D, ByVal Factor As Double) As Point2D
            Return New Point2D(Factor * a.x, Factor * a.y)
        End Operator

        ''' <summary>
        ''' Dot product; a vector dotted with its Perpendicular gives zero, for example (1,2)·(−2,1)
        ''' = 0.
        ''' </summary>
        Public Overloads Shared Operator *(ByVal a As Point2D, ByVal b As Point2D) As Double
            Return (a.x * b.x + a.y * b.y)
        End Operator

    End Class

End Namespace
