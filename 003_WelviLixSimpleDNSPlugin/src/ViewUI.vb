' Base user control for a plug-in's view. Subclasses call SendMsgToService, which raises
' MsgFromViewUI, and override MsgFromService and the layout methods, which by default do nothing.
Option Strict On
Option Explicit On

Public Class ViewUI

    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()
    End Sub

    Public Event MsgFromViewUI(ByVal msg() As Byte)
    Protected Sub SendMsgToService(ByVal msg() As Byte)
        RaiseEvent MsgFromViewUI(msg)
    End Sub

    Public Overridable Sub MsgFromService(ByVal msg() As Byte)
    End Sub

    Public Overridable Function SaveLayout() As String
        Return ""
    End Function
    Public Overridable Sub LoadLayout(ByVal layout As String)
    End Sub

End Class
