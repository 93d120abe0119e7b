/*
 * Holds one group a user belongs to as an identifier, a name and a description.
 * Content.RetrieveGroups creates one for each entry of the "groups" array in the user's community
 * response. It reads "id", "title" and "description", strips quote characters and collects the
 * groups in Content.UserGroups.
 */
using System;

using Newtonsoft.Json.Linq;

namespace PublishToArcGISOnline
{
    /// <summary>
    /// This class represents an ArcGIS online group on a user's account
    /// </summary>
    public class Group
    {
        #region Members

        private String m_id;
        private String m_name;
        private String m_description;

        #endregion Members

        #region Properties

        public String ID
        {
            get { return m_id; }
            set { m_id = value; }
        }

        public String Name
        {
            get { return m_name; }
            set { m_name = value; }
        }

        public String Description
        {
            get { return m_description; }
            set { m_description = value; }
        }

        #endregion Properties

        #region Constructor

        public Group(String id, String name, String description)
        {
            m_id = id;
            m_name = name;
            m_description = description;
        }
        #endregion Constructor
    }
}
