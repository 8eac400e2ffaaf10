' Stand-in of Solid Edge (the host CAD system): the draft document and its sheets. Not the real
' interop; only what the fit table tool calls.
Imports SolidEdgeFramework
Imports SolidEdgeFrameworkSupport

Namespace SolidEdgeDraft

    Public Enum SheetSectionTypeConstants
        igWorkingSection = 0
        igBackgroundSection = 1
    End Enum

    Public Class Section
        Public Property Type As SheetSectionTypeConstants
    End Class

    Public Class SheetSetup
        Public Property SheetWidth As Double = 0.42
        Public Property SheetHeight As Double = 0.297
    End Class

    ''' <summary>A working or background sheet with everything that lies on it.</summary>
    Public Class Sheet
        Public Property Name As String = ""
        Public ReadOnly Property Section As New Section
        Public ReadOnly Property SheetSetup As New SheetSetup
        Public Property Background As Sheet
        Public Property BackgroundVisible As Boolean
        Public ReadOnly Property Layers As New Layers
        Public ReadOnly Property TextBoxes As New TextBoxes
        Public ReadOnly Property Dimensions As New Dimensions
        Public ReadOnly Property Lines2d As New Lines2d
        Public ReadOnly Property Groups As New Groups
        Public ReadOnly Property BlockOccurrences As New BlockOccurrences
        Public ReadOnly Property AttributeSets As New AttributeSets

        Public Sub New()
            Layers.Owner = Me
            TextBoxes.Owner = Me
            Layers.ActiveLayer = Layers.Add("Default")
        End Sub
    End Class

    Public Class DraftDocument
        Inherits SolidEdgeDocument
        ''' <summary>
        ''' A zero-based List, unlike the Sheets collection of Solid Edge's interop, whose Item
        ''' index starts at 1.
        ''' </summary>
        Public ReadOnly Property Sheets As New List(Of Sheet)
        Public Property ActiveSheet As Sheet
        Public ReadOnly Property UnitsOfMeasure As New UnitsOfMeasure
    End Class

    Public Class BlockView
        Public ReadOnly Property Lines2d As New Lines2d
    End Class

    Public Class BlockOccurrence
        Public ReadOnly Property BlockView As New BlockView

        ''' <summary>The bounding box of the block's lines.</summary>
        Public Sub Range(ByRef XMin As Double, ByRef YMin As Double, ByRef XMax As Double, ByRef YMax As Double)
            BlockView.Lines2d.Range(XMin, YMin, XMax, YMax)
        End Sub
    End Class

    Public Class BlockOccurrences
        Inherits Collection1(Of BlockOccurrence)
    End Class

End Namespace
