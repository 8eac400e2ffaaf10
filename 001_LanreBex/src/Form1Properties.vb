' Holds a form's floating or bound mode and its position, and turns them to and from XML text with
' XmlSerializer so they can be stored as one string and read back. Save writes the public
' properties of the current instance. Load builds a new instance from such text and leaves the
' instance it is called on unchanged.
Imports System.Xml.Serialization

Class Form1Properties

#Region "Properties"
#Region "Form"

    ''' <summary>
    ''' These defaults (floating, top 1, left 1) are what Load returns for an empty string, and what
    ''' XmlSerializer keeps for any element absent from the text.
    ''' </summary>
    Private _SettingsFormFloating As Boolean = True
    <System.ComponentModel.Category("Form1"), System.ComponentModel.DisplayName("FormFloating"), _
     System.ComponentModel.Description("Form floating or bound")> _
    Public Property SettingsFormFloating() As Boolean
        Get
            Return _SettingsFormFloating
        End Get
        Set(ByVal value As Boolean)
            _SettingsFormFloating = value
        End Set
    End Property

    Private _SettingsFormTop As Integer = 1
    <System.ComponentModel.Category("Form1"), System.ComponentModel.DisplayName("FormTop"), _
     System.ComponentModel.Description("Form top position")> _
    Public Property SettingsFormTop() As Integer
        Get
            Return _SettingsFormTop
        End Get
        Set(ByVal value As Integer)
            _SettingsFormTop = value
        End Set
    End Property
    Private _SettingsFormLeft As Integer = 1
    <System.ComponentModel.Category("Form1"), System.ComponentModel.DisplayName("FormLeft"), _
     System.ComponentModel.Description("Form left position")> _
    Public Property SettingsFormLeft() As Integer
        Get
            Return _SettingsFormLeft
        End Get
        Set(ByVal value As Integer)
            _SettingsFormLeft = value
        End Set
    End Property
#End Region

#End Region

    ''' <summary>
    ''' All fields are Boolean or Integer, so the memberwise copy shares no state with the original.
    ''' </summary>
    Public Function ShallowCopy() As Form1Properties
        Return DirectCast(Me.MemberwiseClone(), Form1Properties)
    End Function

    Public Function Save() As String
        'convert form properties to string (use xml)
        Dim XMLObjSerializer As XmlSerializer = New XmlSerializer(GetType(Form1Properties))
        Dim serialString As System.IO.StringWriter = New System.IO.StringWriter

        ' Serializes every public read/write property, here the three Settings properties; Load
        ' reverses this.
        XMLObjSerializer.Serialize(serialString, Me)
        serialString.Close()
        Save = serialString.ToString
    End Function
    Public Function Load(ByVal serialString As String) As Form1Properties

        Dim XMLDezerialize As XmlSerializer = New XmlSerializer(GetType(Form1Properties))
        Dim LoadedForm1Properties As Form1Properties

        ' An empty string yields a fresh default instance instead of a deserialization attempt.
        If serialString = "" Then
            LoadedForm1Properties = New Form1Properties
        Else

            Dim stream As System.IO.StringReader = New System.IO.StringReader(serialString)

            LoadedForm1Properties = DirectCast(XMLDezerialize.Deserialize(stream), Form1Properties)
            stream.Close()
        End If

        Return LoadedForm1Properties
    End Function
    '--------------------------------------------------------------------------------------------------------
End Class
