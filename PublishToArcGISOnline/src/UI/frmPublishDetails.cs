/*
 * Lets the signed-in user describe a local file and publish it as a portal item, building all its
 * controls in code. On Load it fills the folder, group and tag lists through a Content object. On
 * Publish it writes the chosen tags, group ids, credits and folder back onto that same object,
 * creates a folder first when the typed name is new, adds the item and then shares it. The token
 * and user name given to the constructor go with every portal call, and the dialog closes with OK
 * only after the item has been added.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using PublishToArcGISOnline;

namespace PublishToArcGISOnlineUI
{
    /// <summary>
    /// Dialog for the details of an item published to the portal (title, summary, tags, credits, folder, sharing);
    /// Publish adds the file to the user's content and shares it to the chosen groups.
    /// </summary>
    public class frmPublishDetails : Form
    {
        private string m_token;
        private string m_username;
        private string m_filePath;
        private string m_url;
        private string m_dataType;
        private string m_fileTypes;

        /// <summary>
        /// Holds the lists that Load reads and the selections that Publish stores before calling
        /// AddItem and ShareItem.
        /// </summary>
        private Content m_content = new Content();
        private TextBox txtTitle = new TextBox { Name = "txtTitle" };
        private TextBox txtSummary = new TextBox { Name = "txtSummary", Multiline = true, Height = 45 };
        private TextBox txtTags = new TextBox { Name = "txtTags" };
        private CheckedListBox lstTags = new CheckedListBox { Name = "lstTags", Height = 60, CheckOnClick = true };
        private TextBox txtCredits = new TextBox { Name = "txtCredits" };
        private ComboBox cboFolder = new ComboBox { Name = "cboFolder", DisplayMember = "Name" };
        private CheckedListBox lstGroups = new CheckedListBox { Name = "lstGroups", Height = 60, CheckOnClick = true, DisplayMember = "Name" };
        private CheckBox chkEveryone = new CheckBox { Name = "chkEveryone", Text = "Share with everyone", AutoSize = true };

        public frmPublishDetails(string token, string username, string filePath, string url, string dataType, string fileTypes)
        {
            m_token = token;
            m_username = username;
            m_filePath = filePath;
            m_url = url;
            m_dataType = dataType;
            m_fileTypes = fileTypes;
            Text = "Publish Plan";

            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            MinimizeBox = MaximizeBox = false;
            // y is the top of the next row, and each AddRow moves it down, so the buttons and the
            // window height follow the last row.
            int y = 12;
            AddRow("File:", new Label { Text = Path.GetFileName(filePath), AutoSize = true }, ref y);
            AddRow("Title:", txtTitle, ref y);
            AddRow("Summary:", txtSummary, ref y);
            AddRow("Tags:", txtTags, ref y);
            AddRow("My tags:", lstTags, ref y);
            AddRow("Credits:", txtCredits, ref y);
            AddRow("Folder:", cboFolder, ref y);
            AddRow("Groups:", lstGroups, ref y);
            AddRow("", chkEveryone, ref y);
            // Publish has no DialogResult, so a click leaves the form open until btnPublish_Click
            // sets OK itself.
            Button btnPublish = new Button { Name = "btnPublish", Text = "Publish", Location = new Point(255, y + 5) };
            Button btnCancel = new Button { Name = "btnCancel", Text = "Cancel", Location = new Point(340, y + 5), DialogResult = DialogResult.Cancel };
            btnPublish.Click += btnPublish_Click;
            Controls.Add(btnPublish);
            Controls.Add(btnCancel);
            CancelButton = btnCancel;
            ClientSize = new Size(430, y + 40);
            txtTitle.Text = Path.GetFileNameWithoutExtension(filePath);
            Load += frmPublishDetails_Load;
        }

        /// <summary>
        /// Places the caption at x 12 and the control at x 90, and stretches every control except
        /// labels and check boxes to 325 wide. For example, a control 20 high placed at y 12 leaves
        /// y at 40.
        /// </summary>
        private void AddRow(string caption, Control control, ref int y)
        {
            Controls.Add(new Label { Text = caption, Location = new Point(12, y + 3), AutoSize = true });
            control.Location = new Point(90, y);
            if (!(control is Label) && !(control is CheckBox))
            {
                control.Width = 325;
            }
            Controls.Add(control);
            y += control.Height + 8;
        }

        // The user's folders (the root content first), groups and tags as the portal lists them.
        private void frmPublishDetails_Load(object sender, EventArgs e)
        {
            m_content.RetrieveFolders(m_username, m_token);
            m_content.RetrieveGroups(m_username, m_token);
            // The root entry has an empty Id and goes first, so index 0 selects it.
            cboFolder.Items.Add(new Folder("(My Content)", ""));
            // A null list is treated as empty.
            foreach (Folder folder in m_content.UserFolders ?? new List<Folder>())
            {
                cboFolder.Items.Add(folder);
            }
            cboFolder.SelectedIndex = 0;
            foreach (Group group in m_content.UserGroups ?? new List<Group>())
            {
                lstGroups.Items.Add(group);
            }
            foreach (string tag in m_content.GetTags(m_username, m_token))
            {
                lstTags.Items.Add(tag);
            }
        }

        /// <summary>
        /// A folder name typed that the user does not have yet is created first. An item that exists already is
        /// refused with the portal's message and the dialog stays open.
        /// </summary>
        private void btnPublish_Click(object sender, EventArgs e)
        {
            // Typed tags are split on commas and trimmed, with blank ones dropped, then merged
            // with the checked tags; Union drops exact duplicates. For example, the text " a, ,b"
            // with b and c checked gives a, b, c.
            m_content.UserSelectedTags = txtTags.Text.Split(',').Select(t => t.Trim()).Where(t => t != "")
                .Union(lstTags.CheckedItems.Cast<string>()).ToArray();
            m_content.UserSelectedGroups = lstGroups.CheckedItems.Cast<Group>().Select(g => g.ID).ToArray();
            m_content.Credits = txtCredits.Text;
            // Matches the combo text to a listed folder ignoring case, so typing "plans" picks a
            // folder named Plans. Empty text picks the root entry through its empty Id.
            Folder chosen = cboFolder.Items.Cast<Folder>().FirstOrDefault(f => String.Equals(f.Name, cboFolder.Text.Trim(), StringComparison.OrdinalIgnoreCase) ||
                    (f.Id == "" && cboFolder.Text.Trim() == ""));
            if (chosen != null)
            {
                m_content.UserSelectedFolder = chosen.Id;
            }
            else
            {
                // Any other text names a new folder. An empty Id back from CreateFolder stops
                // Publish with the dialog still open.
                m_content.NewFolderName = cboFolder.Text.Trim();
                m_content.UserSelectedFolder = m_content.CreateFolder(m_content.NewFolderName, m_username, m_token);
                if (m_content.UserSelectedFolder == "")
                {
                    return;
                }
                // Listing the new folder means a second Publish with the same text finds it
                // instead of creating it again.
                cboFolder.Items.Add(new Folder(m_content.NewFolderName, m_content.UserSelectedFolder));
            }

            try
            {
                // Tags are sent as one list joined by a comma and a space. An empty id back means
                // the item was not added, and the dialog stays open.
                string itemId = m_content.AddItem(Path.GetFileName(m_filePath), txtTitle.Text, txtSummary.Text, m_url,
                    m_content.UserSelectedFolder, "", m_dataType, m_fileTypes, String.Join(", ", m_content.UserSelectedTags), "",
                    false, m_content.Credits, m_username, m_token, m_filePath);
                if (itemId == "")
                {
                    MessageBox.Show("The item was not added.", Text);
                    return;
                }
                // Sharing is requested only for everyone or for at least one group, and the group
                // ids are joined with bare commas.
                if (chkEveryone.Checked || m_content.UserSelectedGroups.Length > 0)
                {
                    m_content.ShareItem(chkEveryone.Checked, String.Join(",", m_content.UserSelectedGroups), m_username,
                        m_content.UserSelectedFolder, itemId, m_token);
                }
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception ex)
            {
                // Any exception from adding or sharing is shown, and the dialog stays open for
                // another try.
                Cursor.Current = Cursors.Default;
                MessageBox.Show(ex.Message, Text);
            }
        }
    }
}
