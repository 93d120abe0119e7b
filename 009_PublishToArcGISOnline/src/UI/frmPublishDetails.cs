using System;
using System.Windows.Forms;

namespace PublishToArcGISOnlineUI
{
    /// <summary>
    /// Dialog for the details of an item published to the portal (file, type, tags, sharing).
    /// </summary>
    public class frmPublishDetails : Form
    {
        private string m_token;
        private string m_username;
        private string m_filePath;
        private string m_url;
        private string m_dataType;
        private string m_fileTypes;

        public frmPublishDetails(string token, string username, string filePath, string url, string dataType, string fileTypes)
        {
            m_token = token;
            m_username = username;
            m_filePath = filePath;
            m_url = url;
            m_dataType = dataType;
            m_fileTypes = fileTypes;
            Text = "Publish Plan";
        }
    }
}
