' Stand-in of Solid Edge (the host CAD system): text boxes, dimensions, lines and groups. Not the
' real interop; only what the fit table tool calls.
Imports SolidEdgeDraft

Namespace SolidEdgeFrameworkSupport

    ''' <summary>A 1-based collection, as the host's collections are.</summary>
    Public Class Collection1(Of T)
        Implements IEnumerable
        ''' <summary>
        ''' Sheet contents are plain lists wrapped in a 1-based collection whose enumerator walks a
        ''' copy, so items can be deleted during a For Each over it. Text boxes derive their range
        ''' from position and size.
        ''' </summary>
        Public ReadOnly All As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return All.Count
            End Get
        End Property

        Public Function Item(ByVal Index As Integer) As T
            Return All(Index - 1)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return All.ToList.GetEnumerator
        End Function
    End Class

    Public Enum TextHorizontalAlignmentConstants
        igTextHJustLeft = 0
        igTextHJustCentered = 1
        igTextHJustRight = 2
    End Enum

    Public Enum TextPlacementTypeConstants
        igTextAlignLeft = 1
    End Enum

    Public Enum TextBorderTypeConstants
        igTextBorderNone = 0
        igTextBorderLine = 1
    End Enum

    Public Class TextEdit
        Public Property Font As String = "Solid Edge ISO"
        Public Property TextSize As Double = 0.0035
        Public Property HorizontalAlignment As TextHorizontalAlignmentConstants = TextHorizontalAlignmentConstants.igTextHJustLeft
    End Class

    ''' <summary>
    ''' A text box. One added at a point takes its size from its text: a character is 0.6 and a
    ''' line 1.2 times the text size. One added by two points keeps the size it was given.
    ''' </summary>
    Public Class TextBox
        Friend Owner As TextBoxes
        Public Property X As Double
        Public Property Y As Double
        Public Property Text As String = ""
        Public Property Layer As String = ""
        Public ReadOnly Property Edit As New TextEdit
        Public Property BorderOffset As Double
        Public Property BorderLineStyle As String = ""
        Public Property BorderLineWidth As Double
        Public Property BorderType As TextBorderTypeConstants
        Public Property PlacementType As TextPlacementTypeConstants
        Public Property FixedWidth As Double
        Public Property FixedHeight As Double

        Private Function Lines() As String()
            Return Text.Split(ChrW(10))
        End Function

        Public Property Width As Double
            Get
                If FixedWidth > 0 Then Return FixedWidth
                Return Lines.Max(Function(l) l.Length) * Edit.TextSize * 0.6
            End Get
            Set(ByVal value As Double)
                FixedWidth = value
            End Set
        End Property

        Public Property Height As Double
            Get
                If FixedHeight > 0 Then Return FixedHeight
                Return Lines.Length * Edit.TextSize * 1.2
            End Get
            Set(ByVal value As Double)
                FixedHeight = value
            End Set
        End Property

        Public Sub Range(ByRef XMin As Double, ByRef YMin As Double, ByRef XMax As Double, ByRef YMax As Double)
            XMin = X : YMin = Y : XMax = X + Width : YMax = Y + Height
        End Sub

        Public Sub Delete()
            Owner.All.Remove(Me)
        End Sub
    End Class

    ''' <summary>New text boxes lie on the sheet's active layer.</summary>
    Public Class TextBoxes
        Inherits Collection1(Of TextBox)
        Friend Owner As Sheet

        Public Function Add(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As TextBox
            Dim Box As New TextBox With {.X = X, .Y = Y, .Owner = Me}
            If Owner IsNot Nothing AndAlso Owner.Layers.ActiveLayer IsNot Nothing Then Box.Layer = Owner.Layers.ActiveLayer.Name
            All.Add(Box)
            Return Box
        End Function

        Public Function AddByTwoPoints(ByVal X1 As Double, ByVal Y1 As Double, ByVal Z1 As Double,
                                       ByVal X2 As Double, ByVal Y2 As Double, ByVal Z2 As Double) As TextBox
            Dim Box As TextBox = Add(Math.Min(X1, X2), Math.Min(Y1, Y2), Z1)
            Box.FixedWidth = Math.Abs(X2 - X1)
            Box.FixedHeight = Math.Abs(Y2 - Y1)
            Return Box
        End Function
    End Class

    Public Enum DimDispTypeConstants
        igDimDisplayTypeNominal = 1
    End Enum

    Public Class DimStyle
        Public Property AutoSuppressDiameter As Boolean
        Public Property AngularUnits As Integer
    End Class

    ''' <summary>The texts a dimension shows, by index.</summary>
    Public Class DisplayData
        Public ReadOnly Texts As New List(Of String)

        ''' <summary>
        ''' Only Text is filled here; position, height, angle and font come back unchanged, while
        ''' the host reports them for the displayed text.
        ''' </summary>
        Public Sub GetTextAtIndex(ByVal Index As Integer, ByRef Text As String, ByRef X As Double, ByRef Y As Double, ByRef Z As Double,
                                  ByRef Height As Double, ByRef Angle As Double, ByRef Font As Double, ByRef Bold As Double,
                                  ByRef Italic As Double, ByRef Underline As Double)
            Text = Texts(Index)
        End Sub
    End Class

    ''' <summary>A dimension: value in metres (radians for angles), display type and tolerances.</summary>
    Public Class Dimension
        Public Property Value As Double
        Public Property DisplayType As DimDispTypeConstants
        Public Property DimensionType As Integer
        Public Property UseStandardLimitAndFitTolerance As Boolean
        Public Property PrimaryToleranceSymbol As String = ""
        Public Property HoleClassString As String = ""
        Public Property ShaftClassString As String = ""
        Public Property PrimaryUpperTolerance As String = ""
        Public Property PrimaryLowerTolerance As String = ""
        Public ReadOnly Property Style As New DimStyle
        Public ReadOnly Property DisplayData As New DisplayData
        Public Property Document As Object

        Public Function GetDisplayData() As DisplayData
            Return DisplayData
        End Function
    End Class

    Public Class Dimensions
        Inherits Collection1(Of Dimension)
    End Class

    Public Class Line2d
        Public Property X1 As Double
        Public Property Y1 As Double
        Public Property X2 As Double
        Public Property Y2 As Double

        Public ReadOnly Property Angle As Double
            Get
                Return Math.Atan2(Y2 - Y1, X2 - X1)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
            End Get
        End Property

        Public Sub GetStartPoint(ByRef X As Double, ByRef Y As Double)
            X = X1 : Y = Y1
        End Sub

        Public Sub Range(ByRef XMin As Double, ByRef YMin As Double, ByRef XMax As Double, ByRef YMax As Double)
            XMin = Math.Min(X1, X2) : YMin = Math.Min(Y1, Y2) : XMax = Math.Max(X1, X2) : YMax = Math.Max(Y1, Y2)
        End Sub
    End Class

    Public Class Lines2d
        Inherits Collection1(Of Line2d)

        Friend Sub Range(ByRef XMin As Double, ByRef YMin As Double, ByRef XMax As Double, ByRef YMax As Double)
            XMin = All.Min(Function(l) Math.Min(l.X1, l.X2)) : YMin = All.Min(Function(l) Math.Min(l.Y1, l.Y2))
            XMax = All.Max(Function(l) Math.Max(l.X1, l.X2)) : YMax = All.Max(Function(l) Math.Max(l.Y1, l.Y2))
        End Sub
    End Class

    Public Class Group
        Public ReadOnly Property Lines2d As New Lines2d
    End Class

    Public Class Groups
        Inherits Collection1(Of Group)
    End Class

End Namespace
