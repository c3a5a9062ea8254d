// Stand-in for the DNS server program that loads these plug-ins: it does only that program's part,
// loading a plug-in, showing its options and sending it look-ups. It is not a DNS server.
using WelviLix.SimpleDNS.Plugin;
using System;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Windows.Forms;

static class Program
{
    // Usage: README.md.
    [STAThread]
    static void Main(string[] args)
    {
        var type = Assembly.LoadFrom(args[1]).GetExportedTypes()
            .First(t => !t.IsAbstract && typeof(IPlugInBase).IsAssignableFrom(t));
        var plugin = (IPlugInBase)Activator.CreateInstance(type);
        if (args[0] == "options")
        {
            var ui = plugin.GetOptionsUI();
            ui.LoadData(args.Length > 2 ? args[2] : "");
            var form = new Form { Text = plugin.Name, ClientSize = ui.Size + new System.Drawing.Size(0, 30) };
            var ok = new Button { Text = "OK", Dock = DockStyle.Bottom };
            ok.Click += (s, e) =>
            {
                if (!ui.ValidateData())
                    return;
                Console.WriteLine(ui.SaveData());
                form.Close();
            };
            ui.Dock = DockStyle.Fill;
            form.Controls.Add(ui);
            form.Controls.Add(ok);
            Application.Run(form);
            return;
        }

        plugin.LogLine += Console.WriteLine;
        plugin.LoadConfig(args[2]);
        plugin.StartService();
        var rrType = (DNSRRType)Enum.Parse(typeof(DNSRRType), args[3]);
        var fromIP = IPAddress.Parse("127.0.0.1");
        foreach (string arg in args.Skip(4))
        {
            if (plugin is ISkipPlugIn skip)
            {
                Console.WriteLine(arg + ": skip " + skip.Lookup(fromIP, DomainName.Parse(arg), rrType));
                continue;
            }
            var host = (IGetHostPlugIn)plugin;
            IPAddress ip = null;
            DomainName name = null;
            string text = null;
            int ttl = 0;
            if (rrType == DNSRRType.PTR)
                host.LookupReverse(fromIP, IPAddress.Parse(arg), ref name, ref ttl);
            else if (rrType == DNSRRType.TXT)
                host.LookupTXT(fromIP, DomainName.Parse(arg), ref text, ref ttl);
            else
                host.Lookup(fromIP, DomainName.Parse(arg), rrType == DNSRRType.A ? AddressFamily.InterNetwork : AddressFamily.InterNetworkV6, ref ip, ref ttl);
            object answer = ip ?? name ?? (object)text;
            Console.WriteLine(arg + ": " + (answer == null ? "no answer" : answer + " TTL " + ttl));
        }
        plugin.StopService();
    }
}
