/*
 * Holds the details of one portal item as plain settable properties. Content.GetItem builds it
 * from the item's JSON: the id, owner and title, the tags joined into one comma-separated string,
 * the "accessInformation" text as credits, and the "url" value. Fields absent from the response
 * become empty strings.
 */
using System;

using Newtonsoft.Json.Linq;

namespace PublishToArcGISOnline
{
    /// <summary>
    /// This class represents an ArcGIS online item on a user's account
    /// </summary>
    public class Item
    {
        #region Members

        private String m_id;
        private String m_name;
        private String m_title;
        private String m_owner;
        /// <summary>
        /// A single comma-separated string rather than a list. For example, when GetItem reads the
        /// array ["roads","city"] it stores "roads, city".
        /// </summary>
        private String m_tags;
        private String m_credits;
        private string m_itemtype;
        private String m_folder;
        private String m_contentURL;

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

        public String Title
        {
            get { return m_title; }
            set { m_title = value; }
        }

        public String Owner
        {
            get { return m_owner; }
            set { m_owner = value; }
        }

        public String Tags
        {
            get { return m_tags; }
            set { m_tags = value; }
        }

        public String Credits
        {
            get { return m_credits; }
            set { m_credits = value; }
        }

        public string Itemtype
        {
            get { return m_itemtype; }
            set { m_itemtype = value; }
        }

        public String Folder
        {
            get { return m_folder; }
            set { m_folder = value; }
        }

        public String ContentURL
        {
            get { return m_contentURL; }
            set { m_contentURL = value; }
        }

        #endregion Properties

        #region Constructor

        /// <summary>
        /// Arguments are stored by position, and Content.GetItem passes the value of the response's
        /// "item" property as name. Itemtype and Folder are not set here and stay null until
        /// assigned.
        /// </summary>
        public Item(String id, String name, String owner, String title, String tags,
                    String credits, String url)
        {

            m_id = id;
            m_name = name;
            m_owner = owner;
            m_title = title;
            m_tags = tags;
            m_credits = credits;
            m_contentURL = url;
        }
        #endregion Constructor
    }
}
