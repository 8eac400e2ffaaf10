' Stand-in of Solid Edge (the host CAD system): plain managed objects that hold one drawing in
' memory. It is not the real interop; it has only the types and members the add-in and the fit
' table tool call.
Imports System.Runtime.InteropServices

Namespace SolidEdgeFramework

    ''' <summary>
    ''' AddIn records SetAddInInfo data and puts each button on the command bars of the environment
    ''' it finds by CATID, ignoring case. Layers point back to their sheet, so activating or
    ''' deleting a layer changes that sheet's layer list.
    ''' </summary>
    Public Enum SeConnectMode
        seConnectAtStartup = 0
        seConnectByUser = 1
        seConnectExternally = 2
    End Enum

    Public Enum SeDisconnectMode
        seDisconnectAtShutdown = 0
        seDisconnectByUser = 1
        seDisconnectExternally = 2
    End Enum

    Public Enum SeButtonStyle
        seButtonAutomatic = 0
        seButtonIconOnly = 1
        seButtonCaptionOnly = 2
        seButtonIconAndCaption = 3
    End Enum

    Public Enum SeControlType
        SeControlTypeCommandBarButton = 1
    End Enum

    Public Enum DocumentTypeConstants
        igUnknownDocument = 0
        igDraftDocument = 2
    End Enum

    Public Enum ApplicationGlobalConstants
        seApplicationGlobalClassFit = 1
    End Enum

    Public Enum DistanceUnitConstants
        igMeters = 1
        igMillimeters = 2
        igInches = 3
    End Enum

    ''' <summary>What Solid Edge calls on an add-in.</summary>
    Public Interface ISolidEdgeAddIn
        Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As SeConnectMode, ByVal AddInInstance As AddIn)
        Sub OnDisconnection(ByVal DisconnectMode As SeDisconnectMode)
        Sub OnConnectToEnvironment(ByVal EnvCatID As String, ByVal pEnvironmentDispatch As Object, ByVal bFirstTime As Boolean)
    End Interface

    Public Delegate Sub OnCommandHandler(ByVal CommandID As Integer)
    Public Delegate Sub OnCommandUpdateUIHandler(ByVal CommandID As Integer, ByRef nCmdFlags As Integer, ByRef MenuItemText As String, ByRef nIDBitmap As Integer)

    Public Interface ISEAddInEvents_Event
        Event OnCommand As OnCommandHandler
        Event OnCommandUpdateUI As OnCommandUpdateUIHandler
    End Interface

    ''' <summary>The add-in's event source; the host side raises the events.</summary>
    Public Class AddInEvents
        Implements ISEAddInEvents_Event
        Public Event OnCommand As OnCommandHandler Implements ISEAddInEvents_Event.OnCommand
        Public Event OnCommandUpdateUI As OnCommandUpdateUIHandler Implements ISEAddInEvents_Event.OnCommandUpdateUI

        Public Sub RaiseCommand(ByVal CommandID As Integer)
            RaiseEvent OnCommand(CommandID)
        End Sub

        ''' <summary>Returns the command flags the add-in set.</summary>
        Public Function RaiseCommandUpdateUI(ByVal CommandID As Integer) As Integer
            Dim Flags As Integer, Text As String = "", Bitmap As Integer
            RaiseEvent OnCommandUpdateUI(CommandID, Flags, Text, Bitmap)
            Return Flags
        End Function
    End Class

    ''' <summary>What the add-in gave the host for one environment by SetAddInInfo.</summary>
    Public Class AddInInfo
        Public CategoryName As String
        Public CommandNames() As String
        Public CommandIDs() As Integer
    End Class

    ''' <summary>The add-in instance: records what the add-in asks the host for.</summary>
    Public Class AddIn
        Private ReadOnly _Application As Application
        Public ReadOnly Property AddInEvents As Object = New AddInEvents
        Public Property GuiVersion As Integer
        Public Property Description As String = ""
        Public Property GUID As String = ""
        Public Property Visible As Boolean
        Public ReadOnly Property Infos As New Dictionary(Of String, AddInInfo)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal Application As Application, ByVal GUID As String)
            _Application = Application
            Me.GUID = GUID
        End Sub

        ''' <summary>
        ''' Only the category, command names and command ids are kept here; the resource handle and
        ''' the bitmap ids, which the host uses for the command images, are ignored.
        ''' </summary>
        Public Sub SetAddInInfo(ByVal ResourceHandle As Integer, ByVal EnvCatID As String, ByVal CategoryName As String,
                                ByVal IDColorBitmapMedium As Integer, ByVal IDColorBitmapLarge As Integer,
                                ByVal IDMonochromeBitmapMedium As Integer, ByVal IDMonochromeBitmapLarge As Integer,
                                ByVal NumberOfCommands As Integer, ByRef CommandNames() As String, ByRef CommandIDs() As Integer)
            Infos(EnvCatID) = New AddInInfo With {.CategoryName = CategoryName,
                .CommandNames = CType(CommandNames.Clone, String()), .CommandIDs = CType(CommandIDs.Clone, Integer())}
        End Sub

        Public Function AddCommandBarButton(ByVal EnvCatID As String, ByVal CategoryName As String, ByVal CommandID As Integer) As CommandBarButton
            Dim Button As New CommandBarButton With {.Id = CommandID, .Category = CategoryName}
            _Application.Environments.ByCatID(EnvCatID).CommandBars.Buttons.Add(Button)
            Return Button
        End Function
    End Class

    Public Class CommandBarButton
        Public Property Id As Integer
        Public Property Category As String
        Public Property Face As String
        Public Property Style As SeButtonStyle
        Public Property HelpFile As String
        Public Property HelpContextId As Integer

        ''' <summary>Loads the icon file; a missing file throws as the host does.</summary>
        Public Sub LoadFace(ByVal FileName As String)
            Using Img = System.Drawing.Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(FileName)))
            End Using
            Face = FileName
        End Sub
    End Class

    Public Class CommandBars
        Public ReadOnly Property Buttons As New List(Of CommandBarButton)

        Public Function FindControl(ByVal Type As SeControlType, ByVal Id As Integer, ByVal Tag As Object, ByVal Visible As Object) As Object
            Return Buttons.Find(Function(b) b.Id = Id)
        End Function
    End Class

    Public Class Environment
        Public Property Name As String
        Public Property CATID As String
        Public ReadOnly Property CommandBars As New CommandBars
    End Class

    Public Class Environments
        Private ReadOnly _List As New List(Of Environment)

        Public Sub Add(ByVal Name As String, ByVal CATID As String)
            _List.Add(New Environment With {.Name = Name, .CATID = CATID})
        End Sub

        Default Public ReadOnly Property Item(ByVal Name As String) As Environment
            Get
                Return _List.Find(Function(e) e.Name = Name)
            End Get
        End Property

        Public Function ByCatID(ByVal CATID As String) As Environment
            Return _List.Find(Function(e) String.Equals(e.CATID, CATID, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class Window
        ''' <summary>Redraws the window; the stand-in draws nothing.</summary>
        Public Sub Update()
        End Sub
    End Class

    ''' <summary>The application: version, settings and the one open document.</summary>
    Public Class Application
        ''' <summary>
        ''' This starts at a fixed value here, while the host reports the version that is running.
        ''' </summary>
        Public Property Version As String = "106.0.0.0"
        Public Property ActiveDocument As Object
        Public Property ActiveEnvironment As String = ""
        Public ReadOnly Property Environments As New Environments
        Public Property StatusBar As String = ""
        Public Property ScreenUpdating As Boolean = True
        Public Property hWnd As Integer
        Public ReadOnly Property ActiveWindow As New Window
        Public Property OLERequestPendingTimeout As Integer
        Public Property OLEServerBusyTimeout As Integer
        ''' <summary>Global parameters: the class-fit file.</summary>
        Public ReadOnly Property GlobalParameters As New Dictionary(Of ApplicationGlobalConstants, Object)

        Public ReadOnly Property ActiveDocumentType As DocumentTypeConstants
            Get
                If TypeOf ActiveDocument Is SolidEdgeDraft.DraftDocument Then Return DocumentTypeConstants.igDraftDocument
                Return DocumentTypeConstants.igUnknownDocument
            End Get
        End Property

        Public Sub GetGlobalParameter(ByVal Parameter As ApplicationGlobalConstants, ByRef Value As Object)
            GlobalParameters.TryGetValue(Parameter, Value)
        End Sub

        Public Sub SetOLERequestPendingTimeout(ByVal Timeout As Integer)
            OLERequestPendingTimeout = Timeout
        End Sub

        Public Sub SetOLEServerBusyTimeout(ByVal Timeout As Integer)
            OLEServerBusyTimeout = Timeout
        End Sub
    End Class

    Public Class SolidEdgeDocument
        Public Property Name As String = ""
        Public Property FullName As String = ""
        Public Property Application As Application
    End Class

    Public Class Layer
        Friend Owner As SolidEdgeDraft.Sheet
        Public Property Name As String
        Public Property Show As Boolean = True
        Public Property Locatable As Boolean = True

        ''' <summary>True while nothing on the sheet lies on this layer.</summary>
        Public ReadOnly Property IsEmpty As Boolean
            Get
                ' Only text boxes are checked here; the host also counts other graphics on the
                ' layer, such as lines and dimensions.
                Return Not Owner.TextBoxes.All.Exists(Function(t) t.Layer = Name)
            End Get
        End Property

        Public Sub Activate()
            Owner.Layers.ActiveLayer = Me
        End Sub

        Public Sub Delete()
            Owner.Layers.List.Remove(Me)
        End Sub
    End Class

    Public Class Layers
        Friend ReadOnly List As New List(Of Layer)
        Friend Owner As SolidEdgeDraft.Sheet
        Public Property ActiveLayer As Layer

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>1-based, as the host counts.</summary>
        Public Function Item(ByVal Index As Integer) As Layer
            Return List(Index - 1)
        End Function

        Public Function Add(ByVal Name As String) As Layer
            Dim NewLayer As New Layer With {.Name = Name, .Owner = Owner}
            List.Add(NewLayer)
            Return NewLayer
        End Function
    End Class

    Public Class UnitOfMeasure
        Public Property Units As Integer = DistanceUnitConstants.igMillimeters
    End Class

    ''' <summary>Formats and parses lengths (internally metres) in the distance unit set.</summary>
    Public Class UnitsOfMeasure
        Private ReadOnly _Distance As New UnitOfMeasure

        ''' <summary>
        ''' UnitType is ignored here and the single distance unit is returned, whereas the host
        ''' returns the unit of the type asked for.
        ''' </summary>
        Public Function Item(ByVal UnitType As Integer) As UnitOfMeasure
            Return _Distance
        End Function

        Private Function Unit(ByRef Factor As Double) As String
            Select Case _Distance.Units
                Case DistanceUnitConstants.igMeters : Factor = 1 : Return "m"
                Case DistanceUnitConstants.igInches : Factor = 1 / 0.0254 : Return "in"
                Case Else : Factor = 1000 : Return "mm"
            End Select
        End Function

        Public Function FormatUnit(ByVal UnitType As Integer, ByVal Value As Double) As Object
            Dim Factor As Double
            Dim Name As String = Unit(Factor)
            ' The two decimals are fixed here; the host formats by the document's unit readout
            ' settings.
            Return (Value * Factor).ToString("0.00") & " " & Name
        End Function

        ''' <summary>A text that is no number throws, as the host does.</summary>
        Public Function ParseUnit(ByVal UnitType As Integer, ByVal Text As String) As Object
            Dim Factor As Double
            Dim Name As String = Unit(Factor)
            Text = Text.Trim
            If Text.EndsWith(Name) Then Text = Text.Substring(0, Text.Length - Name.Length)
            Return Double.Parse(Text.Trim) / Factor
        End Function
    End Class

    ''' <summary>A named set of attributes (name and value) on a drawing object.</summary>
    Public Class AttributeSet
        Public ReadOnly Values As New Dictionary(Of String, Object)
        Public Property Name As String

        Public ReadOnly Property Count As Integer
            Get
                Return Values.Count
            End Get
        End Property

        Public Function Contains(ByVal Name As String) As Boolean
            Return Values.ContainsKey(Name)
        End Function

        ''' <summary>Nothing when the set holds no attribute of that name.</summary>
        Public Property Value(ByVal Name As String) As Object
            Get
                Dim Result As Object = Nothing
                Values.TryGetValue(Name, Result)
                Return Result
            End Get
            Set(ByVal NewValue As Object)
                Values(Name) = NewValue
            End Set
        End Property

        Public Sub Remove(ByVal Name As String)
            Values.Remove(Name)
        End Sub
    End Class

    Public Class AttributeSets
        Public ReadOnly List As New List(Of AttributeSet)

        ''' <summary>Nothing when the object has no set of that name.</summary>
        Public Function Item(ByVal Name As String) As AttributeSet
            Return List.Find(Function(s) s.Name = Name)
        End Function

        Public Function Add(ByVal Name As String) As AttributeSet
            Dim NewSet As New AttributeSet With {.Name = Name}
            List.Add(NewSet)
            Return NewSet
        End Function
    End Class

End Namespace

Namespace SolidEdgeConstants
    Public Enum UnitTypeConstants
        igDistanceUnit = 1
    End Enum
End Namespace

Namespace SolidEdgeInstallData
    ''' <summary>The host's installation data: only its language.</summary>
    Public Class SEInstallData
        ''' <summary>The installation's language id (LCID); 1031 is German.</summary>
        Public Shared Property LanguageID As Integer = 1031

        Public Function GetLanguageID() As Integer
            Return LanguageID
        End Function
    End Class
End Namespace
