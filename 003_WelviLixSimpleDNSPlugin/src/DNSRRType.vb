Option Strict On
Option Explicit On

''' <summary>
''' The record types that the plug-in interfaces deal in, numbered as in the DNS standards.
''' </summary>
Public Enum DNSRRType

    A = 1
    PTR = 12
    TXT = 16
    AAAA = 28

End Enum
