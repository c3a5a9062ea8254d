Option Strict On
Option Explicit On

''' <summary>
''' Joins values with '|' and splits them again; a '|' or '\' inside a value is written with a
''' '\' before it, so that every value round-trips.
''' </summary>
Public Module modPipeEncoder

    Public Function PipeEncode(ByVal values() As String) As String
        Return String.Join("|", values.Select(Function(v) v.Replace("\", "\\").Replace("|", "\|")))
    End Function

    Public Function PipeDecode(ByVal text As String) As String()
        Dim values As New List(Of String)
        Dim current As New Text.StringBuilder
        Dim escaped As Boolean = False
        For Each c As Char In text
            If escaped Then
                current.Append(c)
                escaped = False
            ElseIf c = "\"c Then
                escaped = True
            ElseIf c = "|"c Then
                values.Add(current.ToString())
                current.Clear()
            Else
                current.Append(c)
            End If
        Next
        values.Add(current.ToString())
        Return values.ToArray()
    End Function

End Module
