' Declares the members every plug-in shares: identity text, configuration loading, conflict
' checking, service start and stop, and state saved as a string.
Option Strict On
Option Explicit On

Public Interface IPlugInBase

    ReadOnly Property Name() As String
    ReadOnly Property Description() As String

    ReadOnly Property QueueLength() As Integer

    Event LogLine(ByVal text As String)

    Function InstanceConflict(ByVal config1 As String, ByVal config2 As String, ByRef errorMsg As String) As Boolean

    Sub LoadConfig(ByVal config As String)

    Sub StartService()
    Sub StopService()

    Function SaveState() As String
    Sub LoadState(ByVal state As String)

    ''' <summary>
    ''' Options and view controls come from these members, and the view exchanges raw byte messages
    ''' with the plug-in, tagged with a connection ID.
    ''' </summary>
    Function GetOptionsUI() As OptionsUI

    ReadOnly Property HasViewUI() As Boolean
    Function GetViewUI() As ViewUI
    Sub MsgFromViewUI(ByVal connID As Integer, ByVal msg() As Byte)
    Event MsgToViewUI(ByVal connID As Integer, ByVal msg() As Byte)

End Interface
