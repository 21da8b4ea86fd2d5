/*
 * Lets the user edit a list of folder paths in a dialog. A caller sets InstallFolders before
 * showing it and reads it back after it closes. Add appends a browsed folder that is not already
 * listed, and Remove drops the selected entry.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace ControlMivolorCustomActions
{
    /// <summary>
    /// Shows the MicroStation folders the installer detected and lets the user add or remove
    /// folders before the customization files are copied.
    /// </summary>
    public partial class MicroStationFoldersForm : Form
    {
        public MicroStationFoldersForm()
        {
            InitializeComponent();
        }

        public List<string> InstallFolders
        {
            // Builds a new list on each read, so changing the returned list does not change the
            // list box.
            get { return listFolders.Items.Cast<string>().ToList(); }
            set
            {
                listFolders.Items.Clear();
                listFolders.Items.AddRange(value.ToArray());
            }
        }

        private void buttonAdd_Click(object sender, EventArgs e)
        {
            // Paths are compared as exact strings, so "C:\A" and "c:\a\" are both kept.
            if (folderBrowserDialog1.ShowDialog(this) == DialogResult.OK && !listFolders.Items.Contains(folderBrowserDialog1.SelectedPath))
                listFolders.Items.Add(folderBrowserDialog1.SelectedPath);
        }

        private void buttonRemove_Click(object sender, EventArgs e)
        {
            // SelectedIndex is -1 when nothing is selected, so the click then does nothing.
            if (listFolders.SelectedIndex >= 0)
                listFolders.Items.RemoveAt(listFolders.SelectedIndex);
        }
    }
}
