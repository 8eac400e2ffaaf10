' Holds the settings for a tolerance table on a Solid Edge draft sheet and persists them on that
' sheet as one XML string. The public properties carry property-grid attributes for editing and
' are also the elements XmlSerializer writes, so each property's name is its stored key. The save
' methods serialize an instance with ToXmlString and store the text under a fixed attribute set
' and attribute name. ReadPasTabAttributes fetches that string and rebuilds an instance with
' FromXmlString. HasPasTabAttributes and ClearPasTabAttributes address the same set and name pair.
Option Explicit On
Option Strict On
Imports SolidEdgeDraft
Imports System.ComponentModel

Public Class TolTableProperties

    ''' <summary>
    ''' Attribute set and attribute name used by every read, save, clear and presence check;
    ''' changing either leaves XML already stored on sheets unreachable.
    ''' </summary>
    Private Const ATTR_LIST_NAME As String = "PBUSETools"
    Private Const ATTR_NAME_TOL_TAB As String = "TolTableAttr"

    ''' <summary>
    ''' XmlSerializer writes enum members by name, so renaming a member of any of these enums makes
    ''' stored settings that use it fail to deserialize, and ReadPasTabAttributes then returns
    ''' Nothing.
    ''' </summary>
    Public Enum SETextHzAlignment
        TextHzAlignLeft = 0
        TextHzAlignCenter = 1
        TextHzAlignRight = 2
        TextHzAlignIndent = 3
        TextHzAlignJustify = 16
    End Enum

    Public Enum DimFilterConstants
        TolerancesAndClasses = 1
        OnlyClasses = 2
        OnlyTolerances = 3
    End Enum

    Public Enum TablePosition
        Undefined = 0
        BottomLeft = 1
        TopLeft = 2
        TopRight = 3
        BottomRight = 4
    End Enum

    Public Enum TableForm
        Tolerances = 0
        Limits = 1
        TolerancesLimits = 2
        ToleranceUpperLower = 3
        UpperLower = 4
    End Enum

    ''' <summary>
    ''' XmlSerializer creates the object with the parameterless constructor before filling it, so
    ''' elements missing from stored XML keep these initializer defaults, and unknown elements are
    ''' ignored.
    ''' </summary>
    <DisplayName("SelectPos"), Description("Key Point"), Category("ClsTab")>
    Public Property SelectPos As TablePosition = TablePosition.TopLeft
    <Category("ClsTab"), DisplayName("BottomL"), Description("Distance to bottom/left y")>
    Public Property BottomL As Double = 0.005
    <DisplayName("LeftB"), Description("Distance to bottom/left x"), Category("ClsTab")>
    Public Property LeftB As Double = 0.005
    <Description("Distance to top/left x"), DisplayName("LeftT"), Category("ClsTab")>
    Public Property LeftT As Double = 0.005
    <DisplayName("TopL"), Category("ClsTab"), Description("Distance to top/left y")>
    Public Property TopL As Double = 0.005
    <Description("Distance to top/right y"), Category("ClsTab"), DisplayName("TopR")>
    Public Property TopR As Double = 0.005
    <Category("ClsTab"), DisplayName("RightT"), Description("Distance to top/right x")>
    Public Property RightT As Double = 0.005
    <Category("ClsTab"), Description("Distance to bottom/right x"), DisplayName("RightB")>
    Public Property RightB As Double = 0.005
    <Category("ClsTab"), DisplayName("BottomR"), Description("Distance to bottom/right y")>
    Public Property BottomR As Double = 0.005
    <Category("ClsTab"), DisplayName("AutoAlign"), Description("Auto alignment")>
    Public Property AutoAlign As Boolean = False
    <Description("Column header at top or bottom"), DisplayName("ColumnHeaderAtTop"), Category("ClsTab")>
    Public Property ColumnHeaderAtTop As Boolean = True
    <DisplayName("Form"), Category("ClsTab"), Description("Col width Dimension")>
    Public Property TabellenForm As TableForm = TableForm.Tolerances
    <Category("ClsTab"), DisplayName("ColWidth1"), Description("Col width Dimension")>
    Public Property BreiteMass As Double = 0.01
    <Category("ClsTab"), Description("Col width Tolerances"), DisplayName("ColWidth2")>
    Public Property BreiteAbmass As Double = 0.01
    <Description("Col width upper limit"), Category("ClsTab"), DisplayName("ColWidth3")>
    Public Property BreiteHoechstmass As Double = 0.01
    <Category("ClsTab"), DisplayName("ColWidth4"), Description("Col width lower limit")>
    Public Property BreiteMindestmass As Double = 0.01
    <Category("ClsTab"), DisplayName("ColWidth5"), Description("Col width limits")>
    Public Property BreiteGrenzmass As Double = 0.01
    <Category("ClsTab"), DisplayName("ColAlign1"), Description("Col alignment Dimension")>
    Public Property HAlignMass As SETextHzAlignment = SETextHzAlignment.TextHzAlignCenter
    <Category("ClsTab"), DisplayName("ColAlign2"), Description("Col alignment Tolerances")>
    Public Property HAlignAbmass As SETextHzAlignment = SETextHzAlignment.TextHzAlignCenter
    <Category("ClsTab"), DisplayName("ColAlign3"), Description("Col alignment upper limit")>
    Public Property HAlignHoechstmass As SETextHzAlignment = SETextHzAlignment.TextHzAlignCenter
    <Description("Col alignment lower limit"), DisplayName("ColAlign4"), Category("ClsTab")>
    Public Property HAlignMindestmass As SETextHzAlignment = SETextHzAlignment.TextHzAlignCenter
    <DisplayName("ColAlign5"), Category("ClsTab"), Description("Col alignment limits")>
    Public Property HAlignGrenzmass As SETextHzAlignment = SETextHzAlignment.TextHzAlignCenter
    <Category("ClsTab"), DisplayName("Filter"), Description("Filter Dimensions")>
    Public Property Filter As DimFilterConstants = DimFilterConstants.TolerancesAndClasses
    <Description("value like displayed on sheet"), Category("ClsTab"), DisplayName("UseDimDiplayValue")>
    Public _
            Property UseSEValueDisplay As Boolean = True
    <Category("ClsTab"), DisplayName("RoundValue"), Description("Round value to n decimals")>
    Public Property RundenMass As Integer = 2
    <Category("ClsTab"), DisplayName("RoundTolerance"), Description("Round tolerances to n decimals")>
    Public Property RundenToleranz As Integer = 3
    <Category("ClsTab"), DisplayName("RoundLimit"), Description("Round limits to n decimals")>
    Public Property RundenGrenze As Integer = 3
    <Description("Cell height"), Category("ClsTab"), DisplayName("Height")>
    Public Property LineHeight As Double = 0.00573
    ''' <summary>
    ''' Browsable(False) only hides this from the property grid; XmlSerializer still writes and
    ''' reads it.
    ''' </summary>
    <Browsable(False), Description("Text Padding")>
    Public Property RandOffset As Double = 0.0#
    <DisplayName("LineWidth"), Description("Line width (m)"), Category("ClsTab")>
    Public Property LineWidth As Double = 0.00025
    <Description("line color"), DisplayName("LineColor"), Category("ClsTab")>
    Public Property LineColor As String = "BLACK"
    <DisplayName("SortDirection"), Category("ClsTab"), Description("sort direction")>
    Public Property SortAscending As Boolean = True
    <DisplayName("Schriftart"), Description("font type"), Category("ClsTab")>
    Public Property Schriftart As String = "Solid Edge ISO"
    <Description("font size"), Category("ClsTab"), DisplayName("Schriftgrad")>
    Public Property Schriftgrad As Double = 0.0035
    <Category("ClsTab"), DisplayName("Schriftfarbe"), Description("line color")>
    Public Property Schriftfarbe As String = "BLACK"

    ''' <summary>
    ''' Returns Nothing in two cases: the indexed check on the sheet is not above zero, or the
    ''' stored text cannot be parsed. A present but empty string gives a fresh default instance
    ''' instead, so callers can tell missing or broken data apart from defaults.
    ''' </summary>
    Public Shared Function ReadPasTabAttributes(ByVal DftSheet As Sheet) As TolTableProperties
        '
        'Liest die Pasßtabellen Attribute von einem DraftBlatt
        '
        Dim seAttr As New SE_Attributes
        seAttr.AttributeListName = ATTR_LIST_NAME
        If seAttr(DftSheet) > 0 Then
            Dim SString As String = seAttr.GetAttributeByName(DftSheet, ATTR_NAME_TOL_TAB)
            Try
                Return FromXmlString(SString)
            Catch ex As Exception
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Stores this instance by passing itself to the shared overload.
    ''' </summary>
    Public Sub SavePasTabAttributes(ByVal DftSheet As Sheet)
        '
        'Speichert die Passtabellen Attribute von einem DraftBlatt
        '
        SavePasTabAttributes(DftSheet, Me)
    End Sub

    Public Shared Sub SavePasTabAttributes(ByVal DftSheet As Sheet, ByVal NewTabAttributes As TolTableProperties)
        '
        'Speichert die Passtabellen Attribute von einem DraftBlatt
        '
        Dim seAttr As New SE_Attributes()
        ' Without a sheet the call does nothing rather than failing; the whole object goes into
        ' one attribute value, so no single setting is saved on its own.
        If DftSheet Is Nothing Then Return
        seAttr.AttributeListName = ATTR_LIST_NAME

        seAttr.SetAttributeByName(DftSheet, ATTR_NAME_TOL_TAB, NewTabAttributes.ToXmlString)
    End Sub

    Public Shared Sub ClearPasTabAttributes(ByVal DftSheet As Sheet)
        '
        'Löscht die Pasßtabellen Attribute in einem DraftBlatt
        '
        Dim seAttr As New SE_Attributes()
        ' Without a sheet there is nothing to delete, so the call returns quietly.
        If DftSheet Is Nothing Then Return
        seAttr.AttributeListName = ATTR_LIST_NAME

        seAttr.DeleteAttributeByName(DftSheet, ATTR_NAME_TOL_TAB)
    End Sub

    Public Shared Function HasPasTabAttributes(ByVal DftSheet As Sheet) As Boolean
        '
        'Prüft, ob ein Block TolTableAttr im Zeichnungsblatt vorhanden ist
        '
        Dim seAttr As New SE_Attributes()
        seAttr.AttributeListName = ATTR_LIST_NAME
        ' Uses the same gate as ReadPasTabAttributes, so a True result means a read will reach the
        ' deserializer, although parsing can still fail and yield Nothing.
        If seAttr(DftSheet) > 0 Then
            Return seAttr.IsAttributePresent(DftSheet, ATTR_NAME_TOL_TAB)
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone gives an independent copy because every property is a value type, an enum or
    ''' an immutable String, so changing the copy leaves the original untouched.
    ''' </summary>
    Public Function ShallowCopy() As TolTableProperties
        Return CType(Me.MemberwiseClone(), TolTableProperties)
    End Function

    Friend Function ToXmlString() As String
        '
        ' Nimmt die aktuellen Einstellungen und schreibt diese in einen XML String,
        ' der als Zeichenkette zurückgegeben wird
        '
        Try
            ' Writing to a StringWriter produces an XML document declared as UTF-16, with one
            ' element per public property.
            Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(TolTableProperties))
            Dim writer As New System.IO.StringWriter()
            xs.Serialize(writer, Me)
            writer.Close()

            Return writer.ToString
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Error xml serializer")
            Return Nothing
        End Try
    End Function

    Friend Shared Function FromXmlString(ByVal serialString As String) As TolTableProperties
        '
        ' Abrufen der aktuellen Einstellungen aus einem String
        '
        Dim reader As System.IO.StringReader
        Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(TolTableProperties))

        ' In Visual Basic, Nothing compares equal to an empty string, so both a null and an empty
        ' stored value give a new instance with every property at its default.
        If serialString = "" Then
            Return New TolTableProperties
        Else
            reader = New System.IO.StringReader(serialString)
            Dim settings As New System.Xml.XmlReaderSettings()
            ' DTDs are rejected and no resolver is set, so a document containing a DOCTYPE throws
            ' an XmlException instead of being processed; ReadPasTabAttributes turns that into
            ' Nothing.
            settings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
            settings.XmlResolver = Nothing
            Dim xmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(reader, settings)
            ' A root element other than TolTableProperties, or a value that does not fit its
            ' property type, throws InvalidOperationException here.
            Dim clsTabDialogData As TolTableProperties = CType(xs.Deserialize(xmlReader), TolTableProperties)
            xmlReader.Close()
            reader.Close()

            Return clsTabDialogData
        End If
    End Function
End Class
