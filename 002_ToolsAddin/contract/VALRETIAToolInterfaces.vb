Imports System.Collections.ObjectModel

Namespace VALRETIATool.VALRETIAToolInterfaces

    ''' <summary>
    ''' What the add-in reads from a tool before it is loaded: names, index, key and SE version.
    ''' </summary>
    Public Interface IPBUToolInfo
        Function GetLanguage() As String
        Sub SetLanguage(ByVal Language As String)
        Function GetToolShortName() As String
        Function GetToolName() As String
        Function GetToolDescription() As String
        Function GetToolIndex() As Integer
        Function GetToolKey() As String
        Function GetToolSEVersion() As Integer
    End Interface

    ''' <summary>
    ''' The tool's commands, as the add-in initialises, shows and starts them.
    ''' </summary>
    Public Interface IPBUTool
        Function InitializeTool(ByVal Language As String, ByRef SEAppl As Object) As Boolean
        Function TerminateTool() As Boolean
        Function GetCommandCount() As Integer
        Function GetCommandText(ByVal i As Short) As String
        Function GetCommandDescription(ByVal i As Short) As String
        Function GetCommandGroup(ByVal i As Short) As String
        Function GetCommandIconFile(ByVal i As Short) As String
        Function GetCommandStyle(ByVal i As Short) As Integer
        Sub StartCommand(ByVal CmdIndex As Short, ByRef SEDocument As Object)
        Function GetUpdatedUICommand(ByVal i As Short) As Integer
        Function GetEnvironmentCommands(ByVal EnvCatid As String) As Collection(Of Integer)
    End Interface

End Namespace
