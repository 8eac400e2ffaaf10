Imports SolidEdgeFramework
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Form

''' <summary>
''' The properties dialog command. It keeps running until TerminateFunction is called.
''' </summary>
Class Command1Steps
    Inherits CommandSteps
#Region "Shared Declarations"
    Friend Property TabAttributes() As TolTableProperties
#End Region
    Friend Overrides Function InitFunctionSteps(ByVal TCInfo As ToolCommandInfo) As CommandStepsResult
        Dim ret As CommandStepsResult

        ret = MyBase.InitFunctionSteps(TCInfo)
        If ret = CommandStepsResult.ContinueCommand Then

            If TCInfo.Parent.SEApplication.ActiveDocumentType = DocumentTypeConstants.igDraftDocument Then

                InitObjects(TCInfo)

                ' Sheets not allowed by SheetAllowedForPMTable abort the command with a message.
                If SheetAllowedForPMTable(CurrentSheet) Then

                    ' -------------------------- Defaultattribute -----------------------
                    'Holt die Werte aus der Registry, falls nichts da ist holt sie die Defaultwerte aus Options
                    Dim SaveLocation As PasTabSaveLocation
                    Dim SavedPTableProperties As TolTableProperties = GetSavedPassTabAttributes(SaveLocation)


                    'Store table attributes in table and very first time in options:
                    If SaveLocation = PasTabSaveLocation.NotFound Then  'First time
                        ' On first use the corrected defaults are written back into the options
                        ' instead of into the drawing. Separate copies keep the options from
                        ' sharing an instance with TabAttributes.
                        TabAttributes = TCInfo.Parent.Options.TolTableAttributes.ShallowCopy()
                        CorrectColWiths(TabAttributes)
                        CorrectRowHeight(TabAttributes)
                        TCInfo.Parent.Options.TolTableAttributes = TabAttributes.ShallowCopy()
                    Else
                        TabAttributes = SavedPTableProperties.ShallowCopy()
                    End If

                Else
                    MsgBox("BG Sheet not allowed")
                    Return CommandStepsResult.AbortCommand
                End If
            Else
                'Nothing todo, there is no active Drawing
            End If
            ' Without an active draft document, TabAttributes stays unset.
            Return CommandStepsResult.ContinueCommand
        Else
            Return ret
        End If

    End Function
    ''' <summary>
    ''' Order: clear the status bar, deactivate, restore the layer, release the objects, then run
    ''' the base termination.
    ''' </summary>
    Friend Overrides Sub TerminateFunction()
        Dim myParent As ClsToolCommands = Me.TCommandInfo.Parent

        _StatusText = ""
        SetStatusBar(myParent.SEApplication, _StatusText)
        MyBase.DeactivateFunction()

        RestoreOldLayer()
        ReleaseObjects()

        MyBase.TerminateFunction()
        myParent = Nothing

    End Sub
End Class
