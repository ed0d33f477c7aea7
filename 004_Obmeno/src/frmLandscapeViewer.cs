using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Krypton.Toolkit;
using Obmeno.Core;
using Obmeno.Core.Landscape;
using Newtonsoft.Json;
using XenAPI;
using BrightIdeasSoftware;

namespace Obmeno
{
    public partial class frmLandscapeViewer
    {
        public frmLandscapeViewer()
        {
            InitializeComponent();
            // Sets the Name to the form without the underscore, replacing the designer's value.
            _CloseToolStripMenuItem.Name = "CloseToolStripMenuItem";
        }

        private void CloseToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void frmXenExplore_Load(object sender, EventArgs e)
        {
            // Both lists are only loaded here; "*" and "*" are passed as wildcard filters. The
            // reports are loaded first: that creates the landscape folder the machine list reads.
            List<LandscapeReport> breports = LandscapeManager.LoadLandscapeData("*", "*");
            List<string> machines = LandscapeManager.GetLandscapeMachines();
        }
    }
}
