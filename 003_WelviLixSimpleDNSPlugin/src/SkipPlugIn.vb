' Declares an answer-section enum and the contract for a plug-in whose Lookup returns an integer
' for a query instead of an answer. It keeps the same ask-about and signal members as the answer
' plug-in.
Option Strict On
Option Explicit On

Public Enum DNSAnswerSection

    Answer = 1
    Authority = 2
    Additional = 3

End Enum

Public Interface ISkipPlugIn

    Inherits IPlugInBase

    Function Lookup(ByVal fromIP As Net.IPAddress, ByVal name As DomainName, ByVal rrType As DNSRRType) As Integer

    ReadOnly Property ProvidesAskAboutDomain() As Boolean
    Function GetAskAboutDomain() As DomainName
    ReadOnly Property ProvidesAskAboutRRTypes() As Boolean
    Function GetAskAboutRRTypes() As DNSRRType()

    Event Signal_Send(ByVal c As Integer, ByRef d As Object)
    Sub Signal_Receive(ByVal c As Integer, ByRef d As Object)

End Interface
