using System;
using Newtonsoft.Json.Linq;
using System.Windows.Forms;

namespace PublishToArcGISOnline
{
    /// <summary>
    /// Encapsulates an user used when tokens are returned to know to whom they belong.
    /// </summary>
    public class User
    {
        /// <summary>
        /// Only the username is set at construction; OwnedTags stays null until assigned.
        /// </summary>
        private String m_username;
        private String[] m_ownedTags;

        public String Username
        {
            get { return m_username; }
            set { m_username = value; }
        }
        public String[] OwnedTags
        {
            get { return m_ownedTags; }
            set { m_ownedTags = value; }
        }
        public User(String username)
        {
            m_username = username;
        }
    }
}
