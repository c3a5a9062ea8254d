''' <summary>
''' Writes a temporary hosts file, turns a config into the plug-in's settings by way of the options
''' control, and checks forward and reverse answers. The checks cover letter case, aliases, address
''' families, unreadable lines and which entry wins when a name or address is listed more than once.
''' </summary>
Public Class HostsFileTests

    <Fact>
    Public Sub AnswersLookUpsFromTheHostsFile()
        Dim path = IO.Path.GetTempFileName()
        ' The lines hold a comment, a host with an alias and a trailing comment, an IPv6 entry, an
        ' unreadable address, a second address for the alias, and a second name for 192.0.2.7.
        IO.File.WriteAllLines(path, {"# a comment", "192.0.2.7 Host.example alias # same host", "2001:db8::7 host.example", "bad-address bad.example", "192.0.2.8 alias", "192.0.2.7 other"})
        Dim ui = New HostsFile().GetOptionsUI()
        ui.LoadData(PipeEncode({"1", path, "60"}))
        Dim plugin As IGetHostPlugIn = New HostsFile()
        ' SaveData's output feeds LoadConfig directly, so the options control and the plug-in must
        ' agree on the config format.
        plugin.LoadConfig(ui.SaveData())
        plugin.StartService()

        Dim ip As IPAddress = Nothing, ttl As Integer, name As DomainName = Nothing
        Dim find = Function(text As String, family As AddressFamily)
                       plugin.Lookup(IPAddress.Loopback, DomainName.Parse(text), family, ip, ttl)
                       Return If(ip Is Nothing, Nothing, ip.ToString())
                   End Function
        Assert.Equal("192.0.2.7", find("HOST.example", AddressFamily.InterNetwork))
        Assert.Equal(60, ttl)
        Assert.Equal("192.0.2.7", find("alias", AddressFamily.InterNetwork))
        Assert.Equal("2001:db8::7", find("host.example", AddressFamily.InterNetworkV6))
        ' The line with the unreadable address adds nothing, so this name is unknown.
        Assert.Null(find("bad.example", AddressFamily.InterNetwork))
        ' The alias has only an IPv4 entry, so asking for IPv6 finds nothing, even though
        ' host.example has an IPv6 entry.
        Assert.Null(find("alias", AddressFamily.InterNetworkV6))

        plugin.LookupReverse(IPAddress.Loopback, IPAddress.Parse("192.0.2.7"), name, ttl)
        ' The later name "other" for the same address is not returned.
        Assert.Equal("Host.example", name.ToString())
        plugin.LookupReverse(IPAddress.Loopback, IPAddress.Parse("2001:db8::7"), name, ttl)
        Assert.Equal("host.example", name.ToString())
        IO.File.Delete(path)
    End Sub

End Class
