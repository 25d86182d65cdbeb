Imports System.Windows.Forms

''' <summary>
''' Defn for classes which all UI partshosts must implement.
''' This is mainly so classes which provide content that is used in parts don't have to reference the PartsHost project.
''' </summary>
Public Interface IPartHost
    ''' <summary>
    ''' This method takes a command and args, searches the menu for a match and runs it.
    ''' </summary>
    ''' <param name="FormClosingHandler">if supplied, hook to close action of started form</param>
    Sub LaunchCmd(ByVal cmdShortCut As String, ByVal cmdArgs As Helper.velvatixCmdArgs, Optional ByVal FormClosingHandler As FormClosingEventHandler = Nothing)
    ''' <summary>
    ''' ParamArray lets callers pass zero or more values after msg.
    ''' </summary>
    Sub DisplayMsg(ByVal msg As String, ByVal ParamArray params() As Object)
    Sub DisplayException(ByVal ex As Exception)
    ''' <summary>
    ''' Takes the UIPart instance itself, not its name.
    ''' </summary>
    Sub PartClose(ByVal part As UIPart)
    ''' <summary>
    ''' Lookup uses both the function name and the command arguments.
    ''' </summary>
    Function FindPart(ByVal FunctionName As String, ByVal CmdArgs As Helper.velvatixCmdArgs) As UIPart

End Interface
