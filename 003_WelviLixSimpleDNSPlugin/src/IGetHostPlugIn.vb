' Declares the contract for a host-lookup plug-in, whose Supports properties report which of
' forward, reverse and text lookups it offers. Each Lookup method hands back its result and a TTL
' through ByRef parameters instead of a return value.
Option Strict On
Option Explicit On

Public Interface IGetHostPlugIn

    Inherits IPlugInBase

    ReadOnly Property SupportsReverse() As Boolean
    ReadOnly Property SupportsIPv4() As Boolean
    ReadOnly Property SupportsIPv6() As Boolean
    ReadOnly Property SupportsTXT() As Boolean

    Sub Lookup(ByVal fromIP As Net.IPAddress, ByVal lookupName As DomainName, ByVal AddrFam As Net.Sockets.AddressFamily, ByRef resultIP As Net.IPAddress, ByRef resultTTL As Integer)
    Sub LookupReverse(ByVal fromIP As Net.IPAddress, ByVal lookupIP As Net.IPAddress, ByRef resultName As DomainName, ByRef resultTTL As Integer)
    Sub LookupTXT(ByVal fromIP As Net.IPAddress, ByVal lookupName As DomainName, ByRef resultText As String, ByRef resultTTL As Integer)
    ''' <summary>
    ''' Handlers receive dnsIP by reference, so a handler can set it for the plug-in that raised the
    ''' event.
    ''' </summary>
    Event GetDNSServerIP(ByVal subnetIP As Net.IPAddress, ByVal subnetMaskSize As Byte, ByRef dnsIP As Net.IPAddress)

    ReadOnly Property ProvidesAskAbout() As Boolean
    Sub GetAskAbout(ByRef domain As DomainName, ByRef revIP As Net.IPAddress, ByRef revMaskSize As Byte)

End Interface
