Option Strict On
Option Explicit On

''' <summary>
''' A domain name as its labels, leftmost first; letter case is ignored when two are compared.
''' </summary>
Public Class DomainName
    Implements IEquatable(Of DomainName)

    Private ReadOnly Labels As String()

    Public Shared ReadOnly Root As New DomainName(New String() {})

    Private Sub New(ByVal segments As String())
        Labels = segments
    End Sub

    ''' <summary>
    ''' One trailing dot is allowed; "" and "." give the root. An empty label or one over 63
    ''' characters throws a FormatException.
    ''' </summary>
    Public Shared Function Parse(ByVal text As String) As DomainName
        If text.EndsWith(".") Then text = text.Substring(0, text.Length - 1)
        If text = "" Then Return Root
        Dim segments = text.Split("."c)
        If segments.Any(Function(s) s.Length = 0 OrElse s.Length > 63) Then
            Throw New FormatException("Not a valid domain name: " & text)
        End If
        Return New DomainName(segments)
    End Function

    Public Function SegmentCount() As Integer
        Return Labels.Length
    End Function

    ''' <summary>
    ''' The name less its leftmost label.
    ''' </summary>
    Public Function Parent() As DomainName
        Return New DomainName(Labels.Skip(1).ToArray())
    End Function

    Public Overrides Function ToString() As String
        Return String.Join(".", Labels)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return StringComparer.OrdinalIgnoreCase.GetHashCode(ToString())
    End Function

    Public Overloads Function Equals(ByVal other As DomainName) As Boolean Implements System.IEquatable(Of DomainName).Equals
        Return String.Equals(ToString(), other.ToString(), StringComparison.OrdinalIgnoreCase)
    End Function

End Class
