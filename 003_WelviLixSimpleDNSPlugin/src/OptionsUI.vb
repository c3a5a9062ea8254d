' Base user control for a plug-in's options page. Subclasses override LoadData, ValidateData and
' SaveData, which by default do nothing, accept, and return an empty string.
Option Strict On
Option Explicit On

Public Class OptionsUI

    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()
    End Sub

    Public Delegate Function GetIPCtrlDG(ByVal ipv4 As Boolean, ByVal ipv6 As Boolean) As System.Windows.Forms.Control
    ''' <summary>
    ''' Replaceable delegate that supplies address-entry controls; the default ignores both flags
    ''' and returns a plain TextBox.
    ''' </summary>
    Public GetIPCtrl As New GetIPCtrlDG(AddressOf DefGetIPCtrl)
    Private Shared Function DefGetIPCtrl(ByVal ipv4 As Boolean, ByVal ipv6 As Boolean) As System.Windows.Forms.Control
        Return New TextBox
    End Function

    Public Overridable Sub LoadData(ByVal config As String)
    End Sub

    Public Overridable Function ValidateData() As Boolean
        Return True
    End Function

    Public Overridable Function SaveData() As String
        Return ""
    End Function

End Class
