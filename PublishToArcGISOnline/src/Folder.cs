/*
 * Holds one folder of a user's content as a name and an identifier. Content.RetrieveFolders builds
 * one for each entry of the response's "folders" array, taking the name from "title" and the id
 * from "id", with quote characters removed.
 */
using System;

using Newtonsoft.Json.Linq;

namespace PublishToArcGISOnline
{
    /// <summary>
    /// This class encapsulates an ArcGIS online folder on a user's account .
    /// </summary>
    public class Folder
    {
        #region Members

        private String m_name;
        private String m_id;

        #endregion Members

        #region Properties

        public String Name
        {
            get { return m_name; }
            set { m_name = value; }
        }
        public String Id
        {
            get { return m_id; }
            set { m_id = value; }
        }

        #endregion Properties

        #region Constructor

        public Folder(String name, String ID)
        {
            m_name = name;
            m_id = ID;
        }

        #endregion Constructor
    }
}
