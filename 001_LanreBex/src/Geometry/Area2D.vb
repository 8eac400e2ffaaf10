' Keeps an axis-aligned rectangle as minimum and maximum X and Y. The rectangle grows point by
' point or from other rectangles, and it answers containment, overlap and equality questions using
' a tolerance shared by all instances. A flag records whether any bounds were set; until then the
' min/max getters report zero and the first added point seeds all four bounds. The public point
' and area methods pass their work to _AddPoint and _IsPointInside, which use the interval and
' tolerance helpers from MathExt.
Imports LanreBex.VALRETIAMath.MathExt

Namespace Geometry

    Public Class Area2D
        ''' <summary>
        ''' False until a constructor or _AddPoint sets real bounds; the min/max getters,
        ''' IsValidArea and _AddPoint all branch on it.
        ''' </summary>
        Private _areadefined As Boolean = False
        Private _XMin As Double
        Private _XMax As Double
        Private _YMin As Double
        Private _YMax As Double

        ''' <summary>
        ''' Shared by every Area2D and separate from the Point2D tolerance, so changing it alters
        ''' all later comparisons in =, IsAreaOutside and the inside tests.
        ''' </summary>
        Private Shared _CompTolerance As Double = GeometryConstants.DEF_TOL

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Copies through the public getters, so the bounds are read as the source area reports
        ''' them.
        ''' </summary>
        Public Sub New(ByVal Area As Area2D)
            _XMin = Area.XMin
            _XMax = Area.XMax
            _YMin = Area.YMin
            _YMax = Area.YMax
            _areadefined = True
        End Sub

        ''' <summary>
        ''' Corners may be given in any order. The area counts as defined only when the points
        ''' differ by more than the Point2D tolerance; equal points still store their coordinates,
        ''' but the getters then report zero.
        ''' </summary>
        Public Sub New(ByVal p1 As Point2D, ByVal P2 As Point2D)
            _XMin = Math.Min(p1.x, P2.x)
            _XMax = Math.Max(p1.x, P2.x)
            _YMin = Math.Min(p1.y, P2.y)
            _YMax = Math.Max(p1.y, P2.y)
            _areadefined = p1 <> P2
        End Sub

        ''' <summary>
        ''' Arguments are stored as given, but the area is defined only when min is strictly below
        ''' max on both axes; for example (0,0,2,0) stays undefined because its Y extent is zero.
        ''' </summary>
        Public Sub New(ByVal xmin As Double, ByVal ymin As Double, _
                       ByVal xmax As Double, ByVal ymax As Double)
            _XMin = xmin
            _XMax = xmax
            _YMin = ymin
            _YMax = ymax
            _areadefined = ((_XMin < _XMax) And (_YMin < _YMax))
        End Sub

        ''Comparison in IsAreaInside and IsAreaOutside uses this tolerance
        Public Shared Property CompTolerance() As Double
            Get
                Return _CompTolerance
            End Get
            Set(ByVal value As Double)
                ' Zero falls back to the default and a negative value is stored as its magnitude,
                ' so after a set the tolerance is positive.
                If value = 0.0 Then
                    _CompTolerance = GeometryConstants.DEF_TOL
                Else
                    _CompTolerance = Math.Abs(value)
                End If
            End Set
        End Property

        Public ReadOnly Property IsValidArea() As Boolean
            Get
                ' Also rejects defined areas of zero width or height, such as one seeded by a
                ' single AddPoint call.
                Return (_areadefined And (_XMax <> _XMin) And (_YMax <> _YMin))
            End Get
        End Property

        Public ReadOnly Property XMin() As Double
            Get
                If _areadefined Then
                    Return _XMin
                Else
                    Return 0.0
                End If
            End Get
        End Property

        Public ReadOnly Property XMax() As Double
            Get
                If _areadefined Then
                    Return _XMax
                Else
                    Return 0.0
                End If
            End Get
        End Property

        Public ReadOnly Property YMin() As Double
            Get
                If _areadefined Then
                    Return _YMin
                Else
                    Return 0.0
                End If
            End Get
        End Property

        Public ReadOnly Property YMax() As Double
            Get
                If _areadefined Then
                    Return _YMax
                Else
                    Return 0.0
                End If
            End Get
        End Property

        ''' <summary>
        ''' Width, Height and Area read the raw fields without checking the defined flag.
        ''' </summary>
        Public ReadOnly Property Width() As Double
            Get
                Return _XMax - _XMin
            End Get
        End Property

        Public ReadOnly Property Height() As Double
            Get
                Return _YMax - _YMin
            End Get
        End Property

        Public ReadOnly Property Area() As Double
            Get
                Return (_XMax - _XMin) * (_YMax - _YMin)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "{Min: {" + XMin.ToString + ";" + YMin.ToString + "} Max: {" + _
                    XMax.ToString + ";" + YMax.ToString + "}}"
        End Function

        Public Function ToStringFormat(ByVal Format As String) As String
            Return "{Min: {" + XMin.ToString(Format) + ";" + YMin.ToString(Format) + "} Max: {" + _
                    XMax.ToString(Format) + ";" + YMax.ToString(Format) + "}}"
        End Function

        Public Overloads Shared Operator =(ByVal a As Area2D, ByVal b As Area2D) As Boolean
            ' Both sides must be valid, so an invalid area equals nothing, not even itself, and <>
            ' then returns True. Each bound is compared with strict less-than against the shared
            ' tolerance.
            Return ((a.IsValidArea And _
                    b.IsValidArea) AndAlso _
                    (EqualWithTolerance(a.XMin, b.XMin, _CompTolerance) And _
                    EqualWithTolerance(a.YMin, b.YMin, _CompTolerance) And _
                    EqualWithTolerance(a.XMax, b.XMax, _CompTolerance) And _
                    EqualWithTolerance(a.YMax, b.YMax, _CompTolerance)))
        End Operator

        Public Overloads Shared Operator <>(ByVal a As Area2D, ByVal b As Area2D) As Boolean
            Return Not (a = b)
        End Operator

        Public Overloads Shared Operator +(ByVal a As Area2D, ByVal b As Area2D) As Area2D
            ' Builds a new area covering both operands; neither operand is modified.
            Dim c As New Area2D(a)
            c.AddArea(b)
            Return c
        End Operator

        Public Overloads Sub AddPoint(ByVal x As Double, ByVal y As Double)
            _AddPoint(x, y)
        End Sub

        Public Overloads Sub AddPoint(ByVal p As Point2D)
            _AddPoint(p.x, p.y)
        End Sub

        Public Overloads Sub AddArea(ByVal a As Area2D)
            ' Adding the two opposite corners encloses the whole rectangle, since every other
            ' point of it lies between them.
            _AddPoint(a.XMin, a.YMin)
            _AddPoint(a.XMax, a.YMax)
        End Sub

        ''' <summary>
        ''' Shifts the stored bounds directly, whether or not the area is defined.
        ''' </summary>
        Public Overloads Sub Move(ByVal dx As Double, ByVal dy As Double)
            _XMin = _XMin + dx
            _XMax = _XMax + dx
            _YMin = _YMin + dy
            _YMax = _YMax + dy
        End Sub

        Public Overloads Function IsPointInside(ByVal x As Double, _
                                                ByVal y As Double) As Boolean
            Return _IsPointInside(x, y)
        End Function

        Public Overloads Function IsPointInside(ByVal p As Point2D) As Boolean
            Return _IsPointInside(p.x, p.y)
        End Function

        Public Overloads Function IsAreaInside(ByVal a As Area2D) As Boolean
            ' Only the two corners are tested, which suffices for a rectangle; the validity of
            ' either area is not checked.
            Return (_IsPointInside(a.XMin, a.YMin) And _
                    _IsPointInside(a.XMax, a.YMax))
        End Function

        Public Overloads Function IsAreaOutside(ByVal a As Area2D) As Boolean

            ' If either area is invalid the two are treated as disjoint, which makes
            ' AreaIntersects return False.
            If (Me.IsValidArea And a.IsValidArea) Then
                Dim _IsOutside As Boolean = (a.XMax < XMin) _
                        Or (a.XMin > XMax) _
                        Or (a.YMax < YMin) _
                        Or (a.YMin > YMax)
                If _IsOutside Then Return _IsOutside
                ' Edges that touch within tolerance also count as outside. For this area
                ' [0,1]x[0,1] and a = [1,2]x[0,1], a.XMin equals XMax, so the result is True and
                ' the areas do not intersect.
                _IsOutside = EqualWithTolerance(a.XMax, XMin, _CompTolerance) Or _
                        EqualWithTolerance(a.XMin, XMax, _CompTolerance) Or _
                        EqualWithTolerance(a.YMax, YMin, _CompTolerance) Or _
                        EqualWithTolerance(a.YMin, YMax, _CompTolerance)
                Return _IsOutside
            Else
                Return True
            End If

        End Function

        Public Function AreaIntersects(ByVal a As Area2D) As Boolean
            Return Not (Me.IsAreaOutside(a))
        End Function

#Region " Private functions for internal use "

        Private Sub _AddPoint(ByVal x As Double, ByVal y As Double)
            ' The first point on an undefined area collapses the bounds onto that point; later
            ' points only widen them. For example, adding (1,2) then (3,5) gives min (1,2) and max
            ' (3,5).
            If Not _areadefined Then
                _XMin = x
                _XMax = x
            Else
                If x < _XMin Then
                    _XMin = x
                ElseIf x > _XMax Then
                    _XMax = x
                End If
            End If

            If Not _areadefined Then
                _YMin = y
                _YMax = y
            Else
                If y < _YMin Then
                    _YMin = y
                ElseIf y > _YMax Then
                    _YMax = y
                End If
            End If
            _areadefined = True
        End Sub

        Private Function _IsPointInside(ByVal x As Double, _
                                        ByVal y As Double) As Boolean
            ' Each axis goes through IsInIntervall, so a point on an edge, or outside it by less
            ' than the tolerance, counts as inside.
            If Not IsInIntervall(x, _XMin, _XMax, _CompTolerance) Then
                Return False
            End If

            If Not IsInIntervall(y, _YMin, _YMax, _CompTolerance) Then
                Return False
            End If

            Return True
        End Function

#End Region

    End Class

End Namespace
