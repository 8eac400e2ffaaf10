' Draws the table on the active draft in one run through PasTab_Zeichnen. It uses the table
' attributes saved earlier. On first use it instead builds corrected defaults from the options and
' stores them. Drawing happens with screen updating switched off, and the working layer is set up
' before drawing and restored after it.
Imports SolidEdgeFramework
Imports System.Windows.Forms.Form

Class Command0Steps
    Inherits CommandSteps
    Friend Overrides Function InitFunctionSteps(ByVal TCInfo As ToolCommandInfo) As CommandStepsResult
        Dim ret As CommandStepsResult

        ret = MyBase.InitFunctionSteps(TCInfo)
        If ret = CommandStepsResult.ContinueCommand Then

            ' Anything other than a draft document skips all work but still reports
            ' ContinueCommand.
            If TCInfo.Parent.SEApplication.ActiveDocumentType = DocumentTypeConstants.igDraftDocument Then

                InitObjects(TCInfo)

                Dim SaveLocation As PasTabSaveLocation
                Dim SavedPTableProperties As TolTableProperties = GetSavedPassTabAttributes(SaveLocation)
                Dim PTableProperties As TolTableProperties

                ' NotFound means no attributes are saved yet; a corrected copy of the option
                ' defaults is stored so later runs take the Else branch.
                If SaveLocation = PasTabSaveLocation.NotFound Then  'First time: passmaßtabelle not existend
                    PTableProperties = TCInfo.Parent.Options.TolTableAttributes.ShallowCopy()

                    CorrectColWiths(PTableProperties)
                    CorrectRowHeight(PTableProperties)

                    SavePassTabAttributes(PTableProperties, False)
                Else
                    PTableProperties = SavedPTableProperties.ShallowCopy()
                End If

                TCInfo.Parent.SEApplication.ScreenUpdating = False

                SetupLayer()

                Dim Progress As System.Windows.Forms.ProgressBar = Nothing
                PasTab_Zeichnen(PTableProperties, PTableProperties.Filter, Progress, TCInfo.Parent.NLS)

                TCInfo.Parent.SEApplication.ScreenUpdating = True

                ' RestoreOldLayer pairs with SetupLayer and runs only once drawing and screen
                ' updating have finished.
                RestoreOldLayer()

                _StatusText = ""
                SetStatusBar(TCInfo.Parent.SEApplication, _StatusText)
                ReleaseObjects()

            Else
                'Nothing todo, there is no active Drawing
            End If
            Return CommandStepsResult.ContinueCommand
        Else
            Return ret
        End If

    End Function
End Class
