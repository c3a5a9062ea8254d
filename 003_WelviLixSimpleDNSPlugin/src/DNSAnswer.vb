Option Strict On
Option Explicit On

''' <summary>
''' What IGetAnswerPlugIn.Lookup returns: the records of an answer.
''' </summary>
Public Class DNSAnswer

    Public ReadOnly Records As New List(Of DNSAnswerRecord)

End Class

Public Class DNSAnswerRecord

    Public Section As DNSAnswerSection
    Public Owner As DomainName
    Public RRType As DNSRRType
    Public TTL As Integer
    Public Data As String

End Class
