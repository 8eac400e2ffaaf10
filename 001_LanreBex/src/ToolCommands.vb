Imports SolidEdgeFramework

Namespace VALRETIA.Framework

    ''' <summary>
    ''' The tool's commands, created through ToolBase.InitCommandList. A command runs its steps;
    ''' one with RunAndTerminate ends at once, one with a dialog shows it and stays the current
    ''' command until TerminateCommand.
    ''' </summary>
    Friend Class ClsToolCommands
        Private ReadOnly _ToolCommands(MY_TOOL_COMMAND_COUNT - 1) As ToolCommandInfo

        Friend Property NLS As NLS
        Friend Property Options As ClsOptions
        Friend Property SEApplication As SolidEdgeFramework.Application
        ''' <summary>When True, GetUpdatedUICommand asks GetActivation for the command state.</summary>
        Friend Property TestActivation As Boolean
        Friend Property CurrentCommand As ToolCommandInfo

        Public Sub New()
            InitCommandList(_ToolCommands, Me)
        End Sub

        Friend ReadOnly Property SolidEdgeMPack As Integer
            Get
                Return GetSEMPVersion(SEApplication)
            End Get
        End Property

        ''' <summary>A running command is terminated before the next one starts.</summary>
        Friend Sub StartCommand(ByVal Index As Integer)
            TerminateCommand()
            Dim Info As ToolCommandInfo = _ToolCommands(Index)
            CurrentCommand = Info
            If Info.ToolSteps.InitFunctionSteps(Info) = CommandSteps.CommandStepsResult.AbortCommand OrElse Info.RunAndTerminate Then
                TerminateCommand()
            ElseIf Info.Dialog IsNot Nothing Then
                Info.Dialog.Show()
            End If
        End Sub

        Friend Sub TerminateCommand()
            Dim Info As ToolCommandInfo = CurrentCommand
            If Info IsNot Nothing Then
                CurrentCommand = Nothing
                Info.ToolSteps.TerminateFunction()
            End If
        End Sub

        ''' <summary>The command flags: enabled (1) only while the active document is a draft.</summary>
        Friend Function GetActivation(ByVal Index As Short, ByVal Application As SolidEdgeFramework.Application) As Integer
            If Application IsNot Nothing AndAlso Application.ActiveDocumentType = DocumentTypeConstants.igDraftDocument Then Return 1
            Return 0
        End Function
    End Class

    Friend Class ToolCommandInfo
        Friend ReadOnly Property Parent As ClsToolCommands
        Friend Property ToolSteps As CommandSteps
        Friend Property RunAndTerminate As Boolean
        Friend Property Dialog As Form
        Friend Property DoMouseEvents As Boolean
        Friend Property DialogFloating As Boolean = True

        Public Sub New(ByVal Index As Integer, ByVal Commands As ClsToolCommands)
            Parent = Commands
        End Sub

        Friend Sub TerminateCommand()
            If Parent.CurrentCommand Is Me Then Parent.TerminateCommand()
        End Sub
    End Class

    ''' <summary>The steps of one command; the tool's commands override them.</summary>
    Friend Class CommandSteps
        Public Enum CommandStepsResult
            ContinueCommand
            AbortCommand
        End Enum

        Protected _StatusText As String = ""
        Friend Property TCommandInfo As ToolCommandInfo

        Friend Overridable Function InitFunctionSteps(ByVal TCInfo As ToolCommandInfo) As CommandStepsResult
            TCommandInfo = TCInfo
            If TCInfo.Parent.SEApplication Is Nothing Then Return CommandStepsResult.AbortCommand
            Return CommandStepsResult.ContinueCommand
        End Function

        ''' <summary>Stops the mouse input of the command; these commands take none.</summary>
        Friend Overridable Sub DeactivateFunction()
        End Sub

        ''' <summary>Hides the command's dialog.</summary>
        Friend Overridable Sub TerminateFunction()
            If TCommandInfo.Dialog IsNot Nothing Then TCommandInfo.Dialog.Hide()
        End Sub

        Friend Overridable Function DoStepMouseClick(ByVal sButton As Short, ByVal sShift As Short, ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double,
                                                     ByVal lKeyPointType As Integer, ByVal pGraphicDispatch As Object) As CommandStepsResult
            Return CommandStepsResult.ContinueCommand
        End Function
    End Class

End Namespace
