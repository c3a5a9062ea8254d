' Declares the contract for a plug-in that answers a query from the asker's address, name and
' record type with a DNSAnswer, and that trades signals through a send event and a receive method.
Option Strict On
Option Explicit On

Public Interface IGetAnswerPlugIn

    Inherits IPlugInBase

    Function Lookup(ByVal fromIP As Net.IPAddress, ByVal name As DomainName, ByVal rrType As DNSRRType) As DNSAnswer

    ReadOnly Property ProvidesAskAboutDomain() As Boolean
    Function GetAskAboutDomain() As DomainName
    ReadOnly Property ProvidesAskAboutRRTypes() As Boolean
    Function GetAskAboutRRTypes() As DNSRRType()

    Event Signal_Send(ByVal c As Integer, ByRef d As Object)
    Sub Signal_Receive(ByVal c As Integer, ByRef d As Object)

End Interface
