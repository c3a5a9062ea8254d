/*
 * Returns a configured skip count from Lookup when a DNS name is on a domain list, and zero
 * otherwise. LoadConfig builds two sets from a pipe-encoded configuration string, and Lookup reads
 * them. LoadConfig must therefore run before Lookup, since only LoadConfig creates the sets. Names
 * are matched exactly against one set and, walking up through parent names, against the wildcard
 * set. The other interface members return fixed values or do nothing.
 */
using WelviLix.SimpleDNS.Plugin;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Windows.Forms;

namespace DomWhitelist
{

    public class WhiteList : ISkipPlugIn
    {
        /// <summary>
        /// Value Lookup returns on a match, parsed from the second decoded configuration field.
        /// </summary>
        private int CfgSkip;
        /// <summary>
        /// Both dictionaries are used as sets: only keys matter and every value is null. Wildcard
        /// keys hold the entry with its leading "*." removed.
        /// </summary>
        private Dictionary<DomainName, object> CfgLstExact;
        private Dictionary<DomainName, object> CfgLstWild;

        public string Name
        {
            get { return "Domain Whitelist"; }
        }

        public string Description
        {
            get { return "Use to skip other plug-in instances for listed domains"; }
        }

        public int QueueLength
        {
            get { return 0; }
        }

        public bool HasViewUI
        {
            get { return false; }
        }

        public bool ProvidesAskAboutDomain
        {
            get { return true; }
        }

        public bool ProvidesAskAboutRRTypes
        {
            get { return false; }
        }

        public ViewUI GetViewUI()
        {
            return null;
        }

        public bool InstanceConflict(string config1, string config2, ref string errorMsg)
        {
            return false;
        }

        public void LoadState(string state)
        {
        }

        public void MsgFromViewUI(int connID, byte[] msg)
        {
        }

        public void Signal_Receive(int c, ref object d)
        {
        }

        public string SaveState()
        {
            return "";
        }

        public DNSRRType[] GetAskAboutRRTypes()
        {
            return null;
        }

        public void StartService()
        {
        }

        public void StopService()
        {
        }

        public int Lookup(IPAddress fromIP, DomainName name, DNSRRType rrType)
        {
            if (name.SegmentCount() == 0)
                return 0;

            if (CfgLstExact.ContainsKey(name))
                return CfgSkip;

            // Tests the name itself, then each parent down to one segment. For entry
            // "*.example.com", name a.b.example.com tests a.b.example.com, then b.example.com,
            // then example.com, which matches. Bare example.com also matches.
            while (true)
            {
                if (CfgLstWild.ContainsKey(name))
                    return CfgSkip;
                if (name.SegmentCount() == 1)
                    break;
                name = name.Parent();
            }

            return 0;
        }

        public void LoadConfig(string config)
        {
            CfgLstExact = new Dictionary<DomainName, object>();
            CfgLstWild = new Dictionary<DomainName, object>();

            var arr = modPipeEncoder.PipeDecode(config);
            // The first decoded field is never read. int.Parse throws on a non-numeric skip field,
            // and Add throws on a duplicate entry, which ends the load part way.
            CfgSkip = int.Parse(arr[1]);
            for (int i = 2; i <= arr.Length - 1; i++)
            {
                string s = arr[i];
                if (s.StartsWith("*."))
                    CfgLstWild.Add(DomainName.Parse(s.Substring(2)), null);
                else
                    CfgLstExact.Add(DomainName.Parse(s), null);
            }
        }

        public WelviLix.SimpleDNS.Plugin.OptionsUI GetOptionsUI()
        {
            return new OptionsUI();
        }

        public DomainName GetAskAboutDomain()
        {
            return DomainName.Root;
        }

        public event IPlugInBase.LogLineEventHandler LogLine;

        public event IPlugInBase.MsgToViewUIEventHandler MsgToViewUI;

        public event ISkipPlugIn.Signal_SendEventHandler Signal_Send;
    }
}
