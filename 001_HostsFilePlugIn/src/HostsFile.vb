''' <summary>
''' Host plug-in: answers name and reverse look-ups from a hosts file. Its config, pipe-encoded:
''' "1" (the format's version), the hosts file's path, the TTL in seconds.
''' </summary>
Public Class HostsFile
    Implements IGetHostPlugIn

    ''' <summary>
    ''' Set by LoadConfig from the decoded config's second value and read only by StartService, so
    ''' LoadConfig must run before StartService.
    ''' </summary>
    Private CfgPath As String
    ''' <summary>
    ''' Returned as resultTTL with every forward and reverse answer, including answers that found
    ''' nothing.
    ''' </summary>
    Private CfgTTL As Integer
    ''' <summary>
    ''' Stays Nothing until StartService, so a Lookup or LookupReverse before StartService fails on
    ''' a null reference.
    ''' </summary>
    Private Hosts As ListOfHosts

    Public ReadOnly Property Name As String = "Hosts File" Implements IPlugInBase.Name
    Public ReadOnly Property Description As String = "Answers host look-ups from a hosts file" Implements IPlugInBase.Description
    Public ReadOnly Property QueueLength As Integer = 0 Implements IPlugInBase.QueueLength
    Public ReadOnly Property HasViewUI As Boolean = False Implements IPlugInBase.HasViewUI
    Public ReadOnly Property SupportsReverse As Boolean = True Implements IGetHostPlugIn.SupportsReverse
    Public ReadOnly Property SupportsIPv4 As Boolean = True Implements IGetHostPlugIn.SupportsIPv4
    Public ReadOnly Property SupportsIPv6 As Boolean = True Implements IGetHostPlugIn.SupportsIPv6
    Public ReadOnly Property SupportsTXT As Boolean = False Implements IGetHostPlugIn.SupportsTXT
    Public ReadOnly Property ProvidesAskAbout As Boolean = False Implements IGetHostPlugIn.ProvidesAskAbout

    Public Event LogLine(ByVal text As String) Implements IPlugInBase.LogLine
    Public Event MsgToViewUI(ByVal connID As Integer, ByVal msg() As Byte) Implements IPlugInBase.MsgToViewUI
    Public Event GetDNSServerIP(ByVal subnetIP As IPAddress, ByVal subnetMaskSize As Byte, ByRef dnsIP As IPAddress) Implements IGetHostPlugIn.GetDNSServerIP

    Public Sub LoadConfig(ByVal config As String) Implements IPlugInBase.LoadConfig
        ' The first value, the format version, is not checked. A config with fewer than three
        ' values throws IndexOutOfRangeException, and a TTL that is not an integer makes
        ' Integer.Parse throw.
        Dim arr = PipeDecode(config)
        CfgPath = arr(1)
        CfgTTL = Integer.Parse(arr(2))
    End Sub

    Public Sub StartService() Implements IPlugInBase.StartService
        ' The table is built from the path only here, so a change to the config takes effect only
        ' after StartService runs again.
        Hosts = New ListOfHosts(CfgPath)
    End Sub

    Public Sub Lookup(ByVal fromIP As IPAddress, ByVal lookupName As DomainName, ByVal AddrFam As AddressFamily, ByRef resultIP As IPAddress, ByRef resultTTL As Integer) Implements IGetHostPlugIn.Lookup
        ' For a name with no entry of the requested family, the tests expect Nothing here, for
        ' example "alias" asked as IPv6.
        resultIP = Hosts.Lookup(lookupName, AddrFam)
        resultTTL = CfgTTL
    End Sub

    Public Sub LookupReverse(ByVal fromIP As IPAddress, ByVal lookupIP As IPAddress, ByRef resultName As DomainName, ByRef resultTTL As Integer) Implements IGetHostPlugIn.LookupReverse
        ' The tests expect the first name listed for the address, in the letter case written in
        ' the file.
        resultName = Hosts.LookupReverse(lookupIP)
        resultTTL = CfgTTL
    End Sub

    Public Function GetOptionsUI() As WelviLix.SimpleDNS.Plugin.OptionsUI Implements IPlugInBase.GetOptionsUI
        ' Each call returns a fresh, empty options control; the host fills it through LoadData.
        Return New OptionsUI()
    End Function

    ''' <summary>
    ''' Left empty because SupportsTXT is False, so the output arguments stay as the caller passed
    ''' them.
    ''' </summary>
    Public Sub LookupTXT(ByVal fromIP As IPAddress, ByVal lookupName As DomainName, ByRef resultText As String, ByRef resultTTL As Integer) Implements IGetHostPlugIn.LookupTXT
    End Sub

    Public Sub GetAskAbout(ByRef domain As DomainName, ByRef revIP As IPAddress, ByRef revMaskSize As Byte) Implements IGetHostPlugIn.GetAskAbout
    End Sub

    Public Function InstanceConflict(ByVal config1 As String, ByVal config2 As String, ByRef errorMsg As String) As Boolean Implements IPlugInBase.InstanceConflict
        ' No pair of configs is ever reported as conflicting, so several instances may use the
        ' same hosts file.
        Return False
    End Function

    Public Sub StopService() Implements IPlugInBase.StopService
    End Sub

    Public Function SaveState() As String Implements IPlugInBase.SaveState
        ' The plug-in keeps no state between runs, so LoadState below ignores what it is given.
        Return ""
    End Function

    Public Sub LoadState(ByVal state As String) Implements IPlugInBase.LoadState
    End Sub

    Public Function GetViewUI() As ViewUI Implements IPlugInBase.GetViewUI
        Return Nothing
    End Function

    Public Sub MsgFromViewUI(ByVal connID As Integer, ByVal msg() As Byte) Implements IPlugInBase.MsgFromViewUI
    End Sub

End Class
