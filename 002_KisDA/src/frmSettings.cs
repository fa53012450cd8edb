/*
 * Shows every setting in a grid and writes edits back. Load adds one row per item, and Save
 * rebuilds the whole list from the rows, writes it and closes the form.
 */
using System;
using System.Windows.Forms;
using Configuration;

namespace KisDA
{
    public partial class frmSettings : Form
    {
        public frmSettings()
        {
            InitializeComponent();
        }

        private void frmSettings_Load(object sender, EventArgs e)
        {
            // every setting of setting.xml; the key id rides along in the row's Tag
            foreach (ConfigItem item in utility.ini3.GetAll())
            {
                int row = dgvSettings.Rows.Add(item.Section, item.Key, item.Value);
                dgvSettings.Rows[row].Tag = item.KeyId;
            }
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            // Commits a cell that is still being edited, so its typed value is read below.
            dgvSettings.EndEdit();

            ConfigList settings = new ConfigList();
            foreach (DataGridViewRow row in dgvSettings.Rows)
            {
                // Tag holds the KeyId from Load, and users cannot add rows, so every row has one.
                // A cleared Value becomes an empty string.
                settings.Add((string)row.Cells[0].Value, (string)row.Cells[1].Value, (int)row.Tag, Convert.ToString(row.Cells[2].Value));
            }
            utility.ini3.WriteAll(settings, false);
            this.Close();
        }
    }
}
