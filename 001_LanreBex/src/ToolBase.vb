' Shared helpers for the tool: identity and version constants, setup of the two tool commands,
' placement of a form either floating on the screen or parented into the host window, and small
' wrappers around the host's version, status bar and COM objects. SetFormMode and
' GetCurrentLocation share the module fields TopDelta and LeftDelta, so a bound form's position
' must be set through SetFormMode before GetCurrentLocation can report it back. Wherever a
' position is validated, exactly 0,0 counts as invalid and is replaced by FORM_DEF_X and
' FORM_DEF_Y.
Imports SolidEdgeFramework
Imports System.Windows.Forms
Imports System.IO
Imports System.Runtime.InteropServices

Module ToolBase
'=============================================================================================================
'Easy maintanance
'Change Version Number
'copy from Tools as additional source folder
'copy from last ToolProjekt, three files:
'ToolsBase.vb
'VALRETIATool.vb
'  Einloggen_Click
'command text, group, Flyout Caption, tooltip text, status bar text
'NLS-File
'testing: Use XML basics.exe
'=============================================================================================================

    Public Const MY_SE_VERSION As Integer = 106
    Public Const MY_SE_VERSION_STR As String = "106"
    Public Const MY_TOOL_INDEX As Integer = 4
    Public Const MY_SHORT_NAME As String = "ClsTab"
    Public Const MY_NAME As String = "Passmaßtabelle"
    Public Const MY_DESC As String = "Erzeugt eine Tabelle der Passungen auf der Zeichnung"
    Public Const MY_TOOL_UID As String = "{E09F1CA6-8902-413e-A2F4-EEC3C46D4392}"
    Public Const MY_TOOL_DEFAULT_LANGUAGE As String = "de-DE"
    Public Const LOG_FILE_NAME As String = "ClsTab.log"
    ''' <summary>
    ''' Sizes the per-command arrays in VALRETIATool; InitCommandList fills exactly two entries to
    ''' match.
    ''' </summary>
    Public Const MY_TOOL_COMMAND_COUNT As Integer = 2
    Public Const FORM_DEF_X As Integer = 10
    Public Const FORM_DEF_Y As Integer = 120

    Friend g_logging As New DummyLogging
    ''' <summary>
    ''' Difference between the requested and the reported position of a bound form; set by
    ''' SetFormMode and added back by GetCurrentLocation.
    ''' </summary>
    Private TopDelta As Integer
    Private LeftDelta As Integer
#Region "Win32"
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure RECT
        Public Left As Int32
        Public Top As Int32
        Public Right As Int32
        Public Bottom As Int32
    End Structure
    Private Declare Auto Function SetParent Lib "user32.dll" (ByVal hWndChild As Int32, ByVal hWndNewParent As Int32) As Int32
    Private Declare Function GetWindowRect Lib "user32.dll" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
#End Region
    Public Enum CommandId As Integer
        RefreshTable
        TableProperties
    End Enum
    Public Sub InitCommandList(ByVal _ToolCommands() As ToolCommandInfo, ByVal TCommands As ClsToolCommands)
        Dim i As Integer

        ' Fills slots 0 and 1, so the passed array needs at least two elements.
        For i = 0 To 1
            _ToolCommands(i) = New ToolCommandInfo(i, TCommands)
        Next

        'Test murks start
        TCommands.TestActivation = True
        'Test murks end

        _ToolCommands(0).ToolSteps = New Command0Steps()
        ' Command 0 runs its steps once and ends. Command 1 stays active with frmMain as its
        ' dialog and no mouse events, and the dialog holds a link back to its command info.
        _ToolCommands(0).RunAndTerminate = True

        _ToolCommands(1).ToolSteps = New Command1Steps()
        _ToolCommands(1).RunAndTerminate = False
        _ToolCommands(1).Dialog = New frmMain
        _ToolCommands(1).DoMouseEvents = False
        DirectCast(_ToolCommands(1).Dialog, frmMain).MyTCommandInfo = _ToolCommands(1)

    End Sub
    ''' <summary>
    ''' With Change true the form is already shown and its current position is taken over; with
    ''' Change false FrmLeft and FrmTop come from storage and are only validated. The ByRef position
    ''' arguments return the position actually used.
    ''' </summary>
    Public Sub SetFormMode(ByRef ThisForm As Form, ByRef SEAppl As SolidEdgeFramework.Application, ByVal Change As Boolean, ByVal FrmFloating As Boolean, _
                         ByRef FrmLeft As Integer, ByRef FrmTop As Integer)
        'wenn bound

        If FrmFloating Then
            If Change Then
                FrmLeft = ThisForm.Left
                FrmTop = ThisForm.Top
            End If
            ' A null parent handle detaches the form, so it floats as a top-level window
            ' positioned in screen coordinates.
            SetParent(ThisForm.Handle, 0)
            GetFormScreenPosition(FrmLeft, FrmTop)
            If FrmLeft = 0 And FrmTop = 0 Then
                FrmLeft = FORM_DEF_X
                FrmTop = FORM_DEF_Y
            End If
            ThisForm.Top = FrmTop
            ThisForm.Left = FrmLeft

        Else
            If Not SEAppl Is Nothing Then
                If Change Then
                    FrmLeft = ThisForm.Left
                    FrmTop = ThisForm.Top
                End If

                ' Parenting into the host window makes Top and Left relative to that window rather
                ' than to the screen.
                SetParent(ThisForm.Handle, SEAppl.hWnd)

                If Not Change Then
                    GetFormAppPosition(SEAppl, FrmLeft, FrmTop)
                    If FrmLeft = 0 And FrmTop = 0 Then
                        FrmLeft = FORM_DEF_X
                        FrmTop = FORM_DEF_Y
                    End If
                End If

                ThisForm.Top = FrmTop
                ThisForm.Left = FrmLeft

                TopDelta = FrmTop - ThisForm.Top
                LeftDelta = FrmLeft - ThisForm.Left

                'Wenn schon docked: setzen um delta korrigieren
                If Change Then
                    Dim xPos As Integer
                    Dim yPos As Integer

                    yPos = FrmTop + TopDelta
                    xPos = FrmLeft + LeftDelta
                    GetFormAppPosition(SEAppl, xPos, yPos)
                    If xPos = 0 And yPos = 0 Then
                        xPos = FORM_DEF_X
                        yPos = FORM_DEF_Y
                    End If
                    ThisForm.Top = yPos
                    ThisForm.Left = xPos
                    FrmLeft = ThisForm.Left
                    FrmTop = ThisForm.Top

                End If

            Else
                'Form wird nicht mehr geöffnet, existiert schon
                'nichts zu tun
            End If
        End If

    End Sub

    ''' <summary>
    ''' For a bound form the deltas from the last SetFormMode are added back, so the result can be
    ''' passed to SetFormMode again.
    ''' </summary>
    Public Sub GetCurrentLocation(ByRef ThisForm As Form, ByVal FrmFloating As Boolean, ByRef FrmLeft As Integer, ByRef FrmTop As Integer)
        If FrmFloating Then
            FrmTop = ThisForm.Top
            FrmLeft = ThisForm.Left
        Else
            FrmTop = ThisForm.Top + TopDelta
            FrmLeft = ThisForm.Left + LeftDelta
        End If
    End Sub

    ''' <summary>
    ''' Converts Win32 edge coordinates to position plus size. Example: Left 100, Top 50, Right 900,
    ''' Bottom 650 gives an 800 by 600 rectangle at 100,50. A failed GetWindowRect yields an empty
    ''' rectangle.
    ''' </summary>
    Public Function GetWindowRectangle(ByVal WinHandle As Integer) As Rectangle
        Dim Res As Integer
        Dim R As RECT

        Res = GetWindowRect(WinHandle, R)
        If Res = 0 Then
            Return New Rectangle()
        Else
            Return New Rectangle(R.Left, R.Top, R.Right - R.Left, R.Bottom - R.Top)
        End If
    End Function

    ''' <summary>
    ''' Keeps the point only if some attached screen's bounds contain it; otherwise both values
    ''' become 0, which callers swap for the defaults.
    ''' </summary>
    Private Sub GetFormScreenPosition(ByRef xPos As Integer, ByRef yPos As Integer)

        Dim p As New Point(xPos, yPos)
        Dim ScreenFits As Boolean = False

        For Each oScreen As Screen In Screen.AllScreens
            If oScreen.Bounds.Contains(p) Then
                ScreenFits = True
            End If

        Next

        If Not ScreenFits Then
            xPos = 0
            yPos = 0
        End If

    End Sub

    Private Sub GetFormAppPosition(ByRef oApp As SolidEdgeFramework.Application, ByRef xPos As Integer, ByRef yPos As Integer)

        Dim r As Rectangle
        Dim p As Point

        r = GetWindowRectangle(oApp.hWnd)
        ' The tested point is offset by 4 and 65 from the host window corner. Example: a window at
        ' 100,50 sized 800 by 600 and a position of 10,120 give the point 114,235. Width and
        ' height are each cut by FORM_DEF_X to 790 by 590, the point still lies inside, and the
        ' position is kept. An empty rectangle from a failed lookup rejects the position.
        p = New Point(xPos + 4 + r.Left, yPos + 65 + r.Top)

        If r.Width = 0 And r.Height = 0 Then
            xPos = 0
            yPos = 0
        Else
            If r.Width > FORM_DEF_X Then
                r.Width = r.Width - FORM_DEF_X
            End If
            If r.Height > FORM_DEF_X Then
                r.Height = r.Height - FORM_DEF_X
            End If
            If Not r.Contains(p) Then
                xPos = 0
                yPos = 0
            End If
        End If

        r = Nothing
        p = Nothing

    End Sub

    Friend Function GetSEMPVersion(ByVal Appl As SolidEdgeFramework.Application) As Integer
        Dim Version As String
        Dim VersionParts() As String
        Dim VerInt As Integer

        Version = Appl.Version
        VersionParts = Version.Split(".")
        If VersionParts.Length < 3 Then
            Return -1
        Else
            Try
                VerInt = CInt(VersionParts(2))
            Catch E As Exception
                VerInt = -1
            End Try

            Return VerInt
        End If

    End Function

    ''' <summary>
    ''' Status bar failures are swallowed, so a status update cannot interrupt a command;
    ''' GetStatusBar likewise returns an empty string when reading fails.
    ''' </summary>
    Friend Sub SetStatusBar(ByRef SEAppl As SolidEdgeFramework.Application, ByVal text As String)
        Try
            SEAppl.StatusBar = text
        Catch ex As Exception

        End Try

    End Sub

    Friend Function GetStatusBar(ByRef SEAppl As SolidEdgeFramework.Application) As String
        Dim text As String = ""

        Try
            text = SEAppl.StatusBar
        Catch ex As Exception

        End Try

        Return text

    End Function

    ''' <summary>
    ''' A start folder named tools, in any letter case, is taken as a debug layout and its parent is
    ''' used. Example: ...\Tools gives ...\Languages, while ...\Bin gives ...\Bin\Languages.
    ''' </summary>
    Friend Function GetLanguageSource(ByVal Startpath As String) As String
        Dim LanguagePath As String = ""
        Dim BasePath As DirectoryInfo

        BasePath = New DirectoryInfo(Startpath)
        If BasePath.Name.ToLower = "tools" Then 'Debug Path
            LanguagePath = BasePath.Parent.FullName
        Else
            LanguagePath = BasePath.FullName
        End If
        LanguagePath += "\Languages"

        BasePath = Nothing
        Return LanguagePath

    End Function

    Friend Function RegistryPath() As String
        ' Gives "VALRETIA\SE Tools\Version 106\Tools\ClsTab", so each host version keeps separate
        ' settings.
        Return "VALRETIA\SE Tools\Version " & MY_SE_VERSION & "\Tools\" & MY_SHORT_NAME
    End Function

    ''' <summary>
    ''' Reads the object's Type property late-bound through reflection, so any COM object exposing
    ''' it can be passed; any failure, including a missing property, returns 0.
    ''' </summary>
    Friend Function GetSEObjectCOMType(ByRef SEObject As Object) As Integer

        Try

            Return CInt(SEObject.GetType().InvokeMember("Type", Reflection.BindingFlags.GetProperty, Nothing, SEObject, Nothing))

        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Only non-null COM objects are released; other values are ignored.
    ''' </summary>
    Friend Sub ReleaseCOM(ByVal ThisObject As Object)

        If ThisObject IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(ThisObject) Then
            Runtime.InteropServices.Marshal.ReleaseComObject(ThisObject)
            ThisObject = Nothing
        End If

    End Sub
    Friend Class DummyLogging

        Friend LoggingModule As String
        Friend Sub IndentLog()
            'Void
        End Sub

        Friend Sub UnindentLog()
            'Void
        End Sub

        Friend Sub WriteLog(ByVal msg As String)
            'Void
        End Sub

        Friend Sub WriteLog(ByVal m As String, ByVal l As Integer, ByVal msg As String)
            'Void
        End Sub

        Friend Sub WriteLog(ByVal l As Integer, ByVal msg As String)
            'Void
        End Sub
    End Class
End Module
