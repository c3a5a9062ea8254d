/*
 * Edits one whitelist instance's config, a pipe-encoded list: the first field, which SaveData
 * always writes as "1", then the skip count, then the domain lines. LoadData fills the two
 * controls from such a string. ValidateData checks the trimmed, non-blank lines, and SaveData
 * writes the same layout back.
 */
using WelviLix.SimpleDNS.Plugin;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace DomWhitelist
{

    /// <summary>
    /// Options of one whitelist instance: how many following plug-in instances to skip, and the
    /// domains, one a line.
    /// </summary>
    public class OptionsUI : WelviLix.SimpleDNS.Plugin.OptionsUI
    {
        /// <summary>
        /// The minimum is 1 and the maximum is the NumericUpDown default of 100; if a loaded count
        /// falls outside that range, LoadData throws when it sets Value.
        /// </summary>
        private readonly NumericUpDown SkipCount = new NumericUpDown { Minimum = 1, Value = 1, Location = new Point(8, 24) };
        private readonly TextBox Domains = new TextBox { Multiline = true, AcceptsReturn = true, ScrollBars = ScrollBars.Vertical, Location = new Point(8, 72), Size = new Size(300, 160) };

        public OptionsUI()
        {
            Controls.Add(new Label { Text = "Following plug-in instances to skip:", Location = new Point(8, 4), AutoSize = true });
            Controls.Add(SkipCount);
            Controls.Add(new Label { Text = "Domains, one a line (*.name: that name and all below it):", Location = new Point(8, 52), AutoSize = true });
            Controls.Add(Domains);
            Size = new Size(360, 240);
        }

        private IEnumerable<string> Lines()
        {
            // Lines are trimmed and blank ones dropped, so ValidateData and SaveData see the same
            // entries and stray empty lines never reach the config.
            return Domains.Lines.Select(s => s.Trim()).Where(s => s != "");
        }

        public override void LoadData(string config)
        {
            // An empty config keeps the defaults: skip 1 and no domains.
            if (config == "")
                return;
            var arr = modPipeEncoder.PipeDecode(config);
            SkipCount.Value = int.Parse(arr[1]);
            Domains.Lines = arr.Skip(2).ToArray();
        }

        /// <summary>
        /// Each line must parse, and no entry may repeat, since WhiteList.LoadConfig fails the whole
        /// load on a repeat.
        /// </summary>
        public override bool ValidateData()
        {
            var exact = new HashSet<DomainName>();
            var wild = new HashSet<DomainName>();
            foreach (string s in Lines())
            {
                bool isWild = s.StartsWith("*.");
                try
                {
                    // Wildcards go into their own set with the "*." stripped, so "a.org" and
                    // "*.a.org" may both appear. A second "a.org" makes Add return false, and that
                    // case falls through to the message, as a parse failure does.
                    if ((isWild ? wild : exact).Add(DomainName.Parse(isWild ? s.Substring(2) : s)))
                        continue;
                }
                catch (FormatException)
                {
                }
                MessageBox.Show("Not a valid domain, or a repeated one: " + s, "Domain Whitelist");
                return false;
            }
            return true;
        }

        public override string SaveData()
        {
            return modPipeEncoder.PipeEncode(new[] { "1", SkipCount.Value.ToString() }.Concat(Lines()).ToArray());
        }
    }
}
