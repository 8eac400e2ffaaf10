' Declares the designer half of the main window: the control fields that the form's handlers can
' bind to through Handles clauses, a few state fields shared across the class, a constructor that
' builds the controls through InitializeComponent, and a Dispose override that releases the
' designer's component container before the base form cleans itself up.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any method in this class attach to these controls' events with a Handles
    ''' clause; Friend makes the controls reachable from elsewhere in the assembly.
    ''' </summary>
    Friend WithEvents CboAlign4 As System.Windows.Forms.ComboBox
    Friend WithEvents CboAlign5 As System.Windows.Forms.ComboBox
    Friend WithEvents ChkUseSEDispValue As System.Windows.Forms.CheckBox
    Friend WithEvents CboDecimalsValue As System.Windows.Forms.ComboBox
    Friend WithEvents CboDecimalsTol As System.Windows.Forms.ComboBox
    Friend WithEvents CboDecimalsUpper As System.Windows.Forms.ComboBox
    Friend WithEvents lblDecimals As System.Windows.Forms.Label
    Friend WithEvents TxtDecimalsLower As System.Windows.Forms.TextBox
    Friend WithEvents TxtDecimalsLimits As System.Windows.Forms.TextBox
    Friend WithEvents CboColMode As System.Windows.Forms.ComboBox
    Friend WithEvents TBBSaveBackground As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBAllDims As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBTolDims As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBLimitDims As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBsep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents TBBSaveUser As System.Windows.Forms.ToolBarButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CheckBoxAutoDock As System.Windows.Forms.CheckBox
    Friend WithEvents GroupHeaderPosition As System.Windows.Forms.GroupBox
    Friend WithEvents RadioHeaderBottom As System.Windows.Forms.RadioButton
    Friend WithEvents RadioHeaderTop As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents CheckBoxSortDirection As System.Windows.Forms.CheckBox

#Region "Definition der Variablen"
    'Definition der Variablen
    Private PMLayerIndex As Integer        ' layerindex for PM in SE
    ''' <summary>
    ''' Both offsets start at zero, so the table sits exactly at the frame corner until something
    ''' sets them.
    ''' </summary>
    Private TopDelta As Integer = 0             'Für die Positionierung der Tabelle zur Rahmenecke
    Private LeftDelta As Integer = 0            'Für die Positionierung der Tabelle zur Rahmenecke
    Private initialized As Boolean = False

    Private FormTabAttributes As TolTableProperties

#End Region

    ''' <summary>
    ''' The WithEvents fields stay Nothing until InitializeComponent assigns them, so no control may
    ''' be touched before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Dispose still runs if disposing the components throws.
        Try
            ' Managed components are released only on an explicit dispose and only if the
            ' container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
