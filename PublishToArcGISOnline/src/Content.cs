using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Collections.Specialized;
using System.Windows.Forms;
using System.Net;
using Newtonsoft.Json.Linq;
using System.IO;

namespace PublishToArcGISOnline
{
    /// <summary>
    /// Geowarehouse/content Endpoint REST call using POST and do not require any public signing.
    /// Please refer to https://developers.arcgis.com/en/documentation/portal-basics/
    /// </summary>
    public class Content
    {
        #region Data members
        protected const string GeowarehouseRoot = "http://www.arcgis.com/sharing";
        // The portal's sharing root: the PORTAL_URL environment setting, else the portal stand-in's address on this machine.
        protected internal static string GeowarehouseSecureRoot { get { return Environment.GetEnvironmentVariable("PORTAL_URL") ?? "http://127.0.0.1:8580/sharing"; } }

        private string[] m_userSelectedTags;
        private string[] m_userSelectedGroups;
        private string m_userSelectedFolder;
        private string m_credits;
        private string m_newFolderName;

        private List<Group> m_groups;
        private List<Folder> m_folders;
        #endregion Data members

        #region Properties
        public string[] UserSelectedGroups
        {
            get { return m_userSelectedGroups; }
            set { m_userSelectedGroups = value; }
        }
        public string UserSelectedFolder
        {
            get { return m_userSelectedFolder; }
            set { m_userSelectedFolder = value; }
        }
        public string[] UserSelectedTags
        {
            get { return m_userSelectedTags; }
            set { m_userSelectedTags = value; }
        }

        public List<Group> UserGroups
        {
            get { return m_groups; }
            set { m_groups = value; }
        }
        public List<Folder> UserFolders
        {
            get { return m_folders; }
            set { m_folders = value; }
        }
        public string Credits
        {
            get { return m_credits; }
            set { m_credits = value; }
        }
        public string NewFolderName
        {
            get { return m_newFolderName; }
            set { m_newFolderName = value; }
        }

        #endregion Properties

        #region Methods
        /// <summary>
        /// Adds an item to a user's ArcGIS online account.
        /// </summary>
        /// <param name="Name">Name to reference the item.</param>
        /// <param name="Title">Title of the item.</param>
        /// <param name="Description">Description.</param>
        /// <param name="Url">Url to item.</param>
        /// <param name="folderId">The identifier is the ID of the folder to which the item should be added.</param>
        /// <param name="Extent">The bounding box for the item.</param>
        /// <param name="type">Value to be displayed in Site. For example "Code Attachment", "Service Definition", etc.</param>
        /// <param name="typeKeywords">valid values for the value In Site:
        ///                                 Code Attachment  Code
        ///                                 Configuration    Configuration
        ///                                 CSV  CSV
        ///                                 Feature Collection   FeatureCollection
        ///                                 File Geodatabase FileGeodatabase
        ///                                 GeoJson  GeoJson
        ///                                 Geometry Service Geometry Server
        ///                                 GeoPackage   GeoPackage
        ///                                 GeoRSS   GeoRSS
        ///                                 Image Service    Image Service
        ///                                 Locator Package  Locator Package
        ///                                 One or more text tags    Map Document
        ///                                 Map Image Layer  Map Service
        ///                                 One or more text tags    Map Template
        ///                                 One or more text tags    Project Template
        ///                                 Mobile Basemap Package   Mobile Basemap Package
        ///                                 Mobile Map Package   Mobile Map Package
        ///                                 Mobile Scene Package Mobile Scene Package
        ///                                 One or more text tags    Notebook
        ///                                 netCDF   netCDF
        ///                                 Network Analysis Service Network Service
        ///                                 One or more text tags    Normal Map
        ///                                 One or more text tags    Pro Map
        ///                                 Raster    Raster Dataset
        ///                                 ServiceDefinition    Service Definition
        ///                                 El mundo    Spatial data
        ///                                 One or more text tags    Spatial Toolbox
        ///                                 Statistics Service   Statistics Service
        ///                                 Stream Service   Stream Service
        ///                                 One or more text tags    Table
        ///                                 One or more text tags    Task
        ///                                 Tile Package     Tile Package
        ///                                 Vector Tile Package  Vector Tile Package
        ///                                 Vector Tile Service  Vector Tile Service
        /// </param>
        /// <param name="Tags">Descriptive keywords, comma delimited, used to search and group similar items.
        ///                     A tag can contain space characters and must be less than 250 characters in length.</param>
        /// <param name="groups">id of the groups, comma delimited.</param>
        /// <param name="overwrite">When true, if the item exists, it is overwritten with the contents of the 
        /// file or url; used only when adding an item.</param>
        /// <param name="credits">Citation for the item. </param>
        /// <param name="Username">User id.</param>
        /// <param name="Token">The user's or application's authorization token/password.</param>
        /// <param name="filename">filename to publish</param>
        /// <returns>String containing the items id.</returns>
        public string AddItem(String Name, String Title, String Description, String Url,
            String folderId, String Extent, String type, String typeKeywords,
            String Tags, String groups, bool overwrite, String credits,
            String Username, String Token, String filename)
        {
            // Stays empty unless the response reports success as "True"; callers must treat an
            // empty id as "not added" rather than as an error.
            string itemId = "";

            // Wait cursor is reset on the success path only; an exception leaves it showing until
            // something else resets it.
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                WebClient wc = new WebClient();

                //it's probably a better idea to just build the url url  string.
                string URL = GeowarehouseSecureRoot + @"/content/users/" + Username;
                // An empty folder id means the user's root content; a null folder id throws here
                // because of the != comparison only being against "", so pass "" not null.
                if (folderId != "")
                {
                    URL += "/" + folderId;
                }
                // The token travels in the query string alongside the other fields, while the file
                // itself is the POST body.
                URL += "/addItem?f=json&token=" + Token;
                //build the url parameters
                string Parameters = "&name=" + Uri.EscapeDataString(Name);
                Parameters += "&title=" + Uri.EscapeDataString(Title);
                Parameters += "&description=" + Uri.EscapeDataString(Description);
                Parameters += "&tags=" + Uri.EscapeDataString(Tags);
                Parameters += "&overwrite=" + (overwrite ? "true"
                                                         : "false");
                Parameters += "&accessinformation=" + Uri.EscapeDataString(credits);
                Parameters += "&groups=" + groups;
                Parameters += "&type=" + type;
                Parameters += "&typeKeywords=" + typeKeywords;
                Parameters += "&extent=" + Extent;

                Uri u = new Uri(URL + Parameters);
                // UploadFile sends the file as multipart form data; the named file must exist
                // locally or WebClient throws before any request is made.
                byte[] responseBytes = wc.UploadFile(u, "POST", filename);
                String response = System.Text.Encoding.UTF8.GetString(responseBytes);

                JObject jsonObj = JObject.Parse(response);
                JProperty SuccessProp = jsonObj.Property("success");
                // A missing "success" property is how the service signals failure; the body then
                // carries an "error" object instead.
                if (SuccessProp == null)
                {
                    JProperty errorProp = jsonObj.Property("error");
                    if (errorProp != null)
                    {
                        if (errorProp.Value is JObject)
                        {
                            JObject errorObj = errorProp.Value as JObject;
                            string errorCode = (errorObj.Property("code") == null) ? "" :
                                                errorObj.Property("code").Value.ToString();
                            string errorMessage = (errorObj.Property("message") == null) ? "" :
                                                  errorObj.Property("message").Value.ToString();
                            // Code 409 is singled out so callers can offer to retry with overwrite
                            // set, via ItemExistsException; every other error becomes the generic
                            // exception below.
                            if ( errorCode == "409")
                            {
                                throw new ItemExistsException(errorMessage);
                            }
                        }
                    }
                    throw new Exception("Unknown error adding item");
                }
                String success = ((SuccessProp.Value as JValue).Value).ToString();
                // Json.NET renders a boolean true as "True", so this compares against that
                // capitalised form.
                if (success == "True")
                {
                    itemId = ((jsonObj.Property("id").Value as JValue).Value).ToString();
                }
                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)
            {
                // Rethrowing with "throw ex" resets the stack trace to this method.
                throw ex;
            }
            Cursor.Current = Cursors.Default;
            return itemId;
        }

        /// <summary>
        /// Gets an existing item from the ArcGIS online account using the 
        /// item's ID.
        /// </summary>
        /// <param name="Token">User authorization Token.</param>
        /// <param name="itemID">ID of the item.</param>
        /// <returns></returns>
        public Item GetItem(string Token, string itemID)
        {
            Cursor.Current = Cursors.WaitCursor;
            Item item = null;
            try
            {
                WebClient wc = new WebClient();
                // Unlike the user-scoped calls, item details are read from the shared items path,
                // so no username or folder is needed.
                string URL = GeowarehouseSecureRoot + "/content/items/" + itemID;

                NameValueCollection parameters = new NameValueCollection();
                parameters.Add("f", "json");
                parameters.Add("token", Token);

                Byte[] responseBytes = wc.UploadValues(URL, parameters);

                // Convert the byte array to string.
                String response = System.Text.Encoding.UTF8.GetString(responseBytes);
                JObject jsonObj = JObject.Parse(response);
                JProperty itemID_Prop = jsonObj.Property("id");
                // An error response has no "id", which is turned into this generic exception.
                if (itemID_Prop == null)
                {
                    throw new Exception("Unknown error retrieving item");
                }
                string itemId = ((itemID_Prop.Value as JValue).Value).ToString();
                if (itemId != "")
                {
                    string type = "";
                    // The type is read from the "item" property; if that holds an object or array
                    // rather than a plain value, the JValue cast yields null and this throws.
                    JProperty typeProp = jsonObj.Property("item");
                    if (typeProp != null)
                    {
                        type = ((typeProp.Value as JValue).Value).ToString();
                    }
                    string owner = "";
                    JProperty ownerProp = jsonObj.Property("owner");
                    if (ownerProp != null)
                    {
                        owner = ((ownerProp.Value as JValue).Value).ToString();
                    }
                    string title = "";
                    JProperty titleProp = jsonObj.Property("title");
                    if (titleProp != null)
                    {
                        title = ((titleProp.Value as JValue).Value).ToString();
                    }
                    string Tags = "";
                    string tags = "";
                    JProperty tagsProp = jsonObj.Property("tags");
                    if (tagsProp != null)
                    {
                        // Tags come back as a JSON array; they are joined as "a, b, c". Example:
                        // ["roads","2010"] builds "roads, 2010, ", Trim gives "roads, 2010," and
                        // removing the last character leaves "roads, 2010".
                        if ((tagsProp.Value != null) && (tagsProp.Value.First != null))
                        {
                            string firstValue = (tagsProp.Value.First).ToString();
                            tags = (firstValue.Replace("\"", "")) + ", ";
                            for (JToken token = tagsProp.Value.First.Next; token != null; token = token.Next)
                            {
                                firstValue = (token.ToString());
                                tags = tags + (firstValue.Replace("\"", "")) + ", ";
                            }
                            tags = tags.Trim();
                            // Trim runs first so the character removed is the trailing comma, not
                            // the trailing space.
                            Tags = tags.Remove(tags.Length - 1, 1);
                        }
                    }
                    string credits = "";
                    JProperty creditsProp = jsonObj.Property("accessInformation");
                    if (creditsProp != null)
                    {
                        // A JSON null (no credits) gives the empty string.
                        credits = Convert.ToString((creditsProp.Value as JValue).Value);
                    }
                    string url = "";
                    JProperty urlProp = jsonObj.Property("url");
                    if (urlProp != null)
                    {
                        JValue urlJsonValue = urlProp.Value as JValue;
                        // A JSON null url is kept as the empty string instead of being converted.
                        if (urlJsonValue.Value != null)
                        {
                            url = ((urlJsonValue).Value).ToString();
                        }
                    }
                    // The constructor's second argument is a name, so the type read above is
                    // stored as the item's Name; Itemtype and Folder stay null.
                    item = new Item(itemId, type, owner, title, Tags, credits, url);

                }
                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)
            {
                throw ex;
            }
            Cursor.Current = Cursors.Default;
            return item;
        }

        /// <summary>
        /// Share the item with any user group or with everyone(in which case the item is made public).
        /// </summary>
        /// <param name="ShareWithEveryone">Choose to make the item public if true.</param>
        /// <param name="groups">comma delimited ids of groups the item is to be shared with.</param>
        /// <param name="Username">User id</param>
        /// <param name="folderId">Optional; The identifier for the folder containing the item
        ///                         to be shared.</param>
        /// <param name="itemID">The Id of the item that will be shared.</param>
        /// <param name="Token">The user's or application's authorization token/password.</param>
        public void ShareItem(bool ShareWithEveryone, string groups, string Username, 
                            string folderId, string itemID, string Token)
        {
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                //build the url string
                string URL = GeowarehouseSecureRoot + @"/content/users/" + Username;
                if (folderId != "")
                {
                    URL += "/" + folderId;
                }
                URL += "/items/" + itemID + "/share";
                Uri u = new Uri(URL);

                WebClient wc = new WebClient();

                NameValueCollection parameters = new NameValueCollection();
                parameters.Add("f", "json");
                parameters.Add("everyone", ShareWithEveryone ? "true"
                                                             : "false");
                parameters.Add("groups", groups);
                parameters.Add("token", Token);

                Byte[] responseBytes = wc.UploadValues(u, parameters);
                String response = System.Text.Encoding.UTF8.GetString(responseBytes);

                JObject jsonObj = JObject.Parse(response);
                //if notSharedWith is empty and no item id came back, throw exception
                JProperty notSharedProp = jsonObj.Property("notSharedWith");
                // A successful share returns a "notSharedWith" list; its absence means the request
                // failed.
                if (notSharedProp != null)
                {
                    // An empty list means every requested group accepted the item; the returned
                    // itemId is then checked as a second confirmation. A non-empty list is not
                    // treated as an error here.
                    if (notSharedProp.Value.First == null)
                    {
                        string itemId = ((jsonObj.Property("itemId").Value as JValue).Value).ToString();
                        if (itemId == "")
                            throw new Exception("Error: The item was not shared with the group(s)!");
                    }
                }
                else
                    throw new Exception("Error: The item was not shared with the group(s)!");
            }
            catch (Exception ex)
            {
                throw ex;
            }
            // On any exception the wait cursor is left set, since this reset is skipped by the
            // rethrow.
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Returns a  <code>String</code> that provides all the groups
        /// with which the item is shared. 
        /// </summary>
        /// <param name="itemID">Item ID.</param>
        /// <param name="folderId">Existing folder identification.</param>
        /// <param name="username">User name.</param>
        /// <param name="Token">User authentication Token.</param>
        /// <returns></returns>
        public String GetItemGroups(String itemID, String folderId, string username, String Token)
        {
            Cursor.Current = Cursors.WaitCursor;
            String itemGroupsStr = "";
            try
            {
                //build the url string
                string URL = GeowarehouseSecureRoot + @"/content/users/" + username;
                if (folderId != "")
                {
                    URL += "/" + folderId;
                }
                URL += "/items/" + itemID; 
                Uri u = new Uri(URL);

                WebClient wc = new WebClient();

                NameValueCollection parameters = new NameValueCollection();
                parameters.Add("f", "json");
                parameters.Add("token", Token);

                Byte[] responseBytes = wc.UploadValues(u, parameters);
                String response = System.Text.Encoding.UTF8.GetString(responseBytes);

                JObject jsonObj = JObject.Parse(response);
                JProperty groupsProp = jsonObj.Property("sharing");

                if (groupsProp != null)
                {
                    if ((groupsProp.Value != null) && (groupsProp.Value.First != null))
                    {
                        // Reads the second property inside "sharing" and flattens its array to
                        // "id1, id2" by stripping brackets, quotes and line breaks; this depends
                        // on the property order of the service response.
                        JToken groupToken = groupsProp.Value.First.Next;
                        if (groupToken != null)
                        {
                            // Json.NET formats arrays with the platform's line break and indentation,
                            // which these replacements remove; an empty group array gives "".
                            itemGroupsStr = groupToken.First.ToString().Replace(Environment.NewLine + " ", "").Replace("]", "").
                                                                 Replace("[", "").Replace("\"", "").Trim();
                        }
                    }
                }
                else
                    throw new Exception("Error!");
            }
            catch (Exception ex)
            {
                throw ex;
            }
            Cursor.Current = Cursors.Default;
            return itemGroupsStr;
        }

        /// <summary>
        /// Create folder under user's geoxxx account.
        /// </summary>
        /// <param name="Title">Folder name.</param>
        /// <param name="Username">User name.</param>
        /// <param name="Token">Authentication user's Token.</param>
        /// <returns></returns>
        public String CreateFolder(String Title, string Username, String Token)
        {
            // Holds the new folder's id; returns "" on failure, after the error has been shown in
            // a message box instead of thrown.
            string itemId = "";
            try
            {
                //build the url string
                string URL = GeowarehouseSecureRoot + @"/content/users/" + Username + "/createFolder";
                Uri u = new Uri(URL);

                WebClient wc = new WebClient();
                NameValueCollection parameters = new NameValueCollection();
                parameters.Add("f", "json");
                parameters.Add("token", Token);
                parameters.Add("title", Title);

                Byte[] responseBytes = wc.UploadValues(u, parameters);
                String response = System.Text.Encoding.UTF8.GetString(responseBytes);

                JObject jsonObj = JObject.Parse(response);
                JProperty SuccessProp = jsonObj.Property("success");
                if (SuccessProp != null)
                {
                    String success = ((SuccessProp.Value as JValue).Value).ToString();
                    if (success == "True")
                    {
                        // The "folder" property is an object whose "id" is the folder identifier;
                        // it is re-parsed from its text before reading.
                        itemId = ((JObject.Parse(((jsonObj.Property("folder").Value)).ToString()).
                            Property("id").Value as JValue).Value).ToString();
                    }
                }
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.Message);
            }
            return itemId;
        }

        /// <summary>
        /// Returns a list of tags shared by all users.
        /// </summary>
        /// <param name="username">User name.</param>
        /// <param name="token">Authentication user's Token.</param>
        public List<string> GetTags(string username, string token)
        {
            Cursor.Current = Cursors.WaitCursor;
            List<string> tags = new List<string>();
            try
            {
                //build the url string
                string URL = GeowarehouseSecureRoot + @"/community/users/" + username + "/tags";
                Uri u = new Uri(URL);

                WebClient wc = new WebClient();
                NameValueCollection parameters = new NameValueCollection();
                parameters.Add("f", "json");
                parameters.Add("token", token);

                Byte[] responseBytes = wc.UploadValues(u, parameters);
                String response = System.Text.Encoding.UTF8.GetString(responseBytes);

                JObject jsonObj = JObject.Parse(response);
                JProperty tagsProp = jsonObj.Property("tags");
                if (tagsProp != null)
                {
                    if ((tagsProp.Value != null) && (tagsProp.Value.First != null))
                    {
                        JToken token1 = tagsProp.Value.First;
                        // The first entry is handled separately from the loop, but both do the
                        // same work; an empty array is skipped by the check above.
                        JProperty tag1prop = JObject.Parse(((token1).ToString())).Property("tag");
                        tags.Add(((tag1prop.Value).ToString()).Replace("\"",""));
                        for (JToken token2 = tagsProp.Value.First.Next; token2 != null; token2 = token2.Next)
                        {
                            JProperty tag2prop = JObject.Parse(((token2).ToString())).Property("tag");
                            tags.Add(((tag2prop.Value).ToString()).Replace("\"", ""));    
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                // Errors are shown to the user and a partial or empty list is returned, never
                // thrown.
                MessageBox.Show(exc.Message);
            }
            Cursor.Current = Cursors.Default;
            return tags;
        }

        /// <summary>
        /// Returns a list of groups (Tag, Name Description) for a given user.
        /// </summary>
        /// <param name="username">Username</param>
        /// <param name="token">Authentication user's Token.</param>
        public void RetrieveGroups(string username, string token)
        {
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                //build the url string
                string url = GeowarehouseSecureRoot + @"/community/users/" + username;
                Uri u = new Uri(url);

                WebClient wc = new WebClient();
                NameValueCollection parameters = new NameValueCollection();
                parameters.Add("f", "json");
                parameters.Add("token", token);

                Byte[] responseBytes = wc.UploadValues(u, parameters);
                String response = System.Text.Encoding.UTF8.GetString(responseBytes);

                JObject jsonObj = JObject.Parse(response);
                JProperty groupsProp = jsonObj.Property("groups");

                // The group list is replaced on every call, so a failed request leaves it empty or
                // partly filled rather than keeping the previous list.
                m_groups = new List<Group>();
                if (groupsProp != null)
                {
                    if ((groupsProp.Value != null) && (groupsProp.Value.First != null))
                    {
                        // Array entries are objects, so this cast yields null; SetGroupProperties
                        // ignores this argument.
                        JValue firstJsonValue = (groupsProp.Value.First as JValue);
                        string firstToken = (groupsProp.Value.First).ToString();
                        SetGroupProperties(firstJsonValue, firstToken);

                        for (JToken tokenValue = groupsProp.Value.First.Next; tokenValue != null; tokenValue = tokenValue.Next)
                        {
                            firstToken = (tokenValue).ToString();
                            SetGroupProperties(firstJsonValue, firstToken);
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.Message);
            }
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Parses one group object and appends it to m_groups; throws if "id", "title" or
        /// "description" is missing, which aborts the remaining groups.
        /// </summary>
        private void SetGroupProperties(JValue jsonValue, string Token)
        {
            JObject groupJsonObj = JObject.Parse(Token);
            string id = (groupJsonObj.Property("id").Value).ToString().Replace("\"", "");
            string name = (groupJsonObj.Property("title").Value).ToString().Replace("\"", "");
            // A JSON null description becomes the empty string through ToString.
            string description = (groupJsonObj.Property("description").Value).ToString().Replace("\"", "");
            Group group = new Group(id, name, description);
            m_groups.Add(group);
        }

        /// <summary>
        /// Returns a list of folders (Title and Id) for a given user.
        /// </summary>
        /// <param name="username">Username</param>
        /// <param name="token">Authentication user's Token.</param>
        public void RetrieveFolders(string username, string token)
        {
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                //build the url string
                string url = GeowarehouseSecureRoot + @"/content/users/" + username;
                Uri u = new Uri(url);

                WebClient wc = new WebClient();
                NameValueCollection parameters = new NameValueCollection();
                parameters.Add("f", "json");
                parameters.Add("token", token);

                Byte[] responseBytes = wc.UploadValues(u, parameters);
                String response = System.Text.Encoding.UTF8.GetString(responseBytes);

                JObject jsonObj = JObject.Parse(response);
                JProperty foldersProp = jsonObj.Property("folders");

                // The folder list is rebuilt on every call; the root content is not included as a
                // folder.
                m_folders = new List<Folder>();
                if (foldersProp != null)
                {
                    if ((foldersProp.Value != null) && (foldersProp.Value.First != null))
                    {
                        JValue firstJsonValue = (foldersProp.Value.First as JValue);
                        string firstToken = (foldersProp.Value.First).ToString();
                        SetFolderProperties(firstJsonValue, firstToken);

                        for (JToken tokenValue = foldersProp.Value.First.Next; tokenValue != null; tokenValue = tokenValue.Next)
                        {
                            firstToken = (tokenValue).ToString();
                            SetFolderProperties(firstJsonValue, firstToken);
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.Message);
            }
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Parses one folder object and appends it to m_folders; the jsonValue argument is not
        /// used.
        /// </summary>
        private void SetFolderProperties(JValue jsonValue, string Token)
        {
            JObject folderJsonObj = JObject.Parse(Token);
            string id = (folderJsonObj.Property("id").Value).ToString().Replace("\"", "");
            string title = (folderJsonObj.Property("title").Value).ToString().Replace("\"", "");
            // The Folder constructor takes the name first, then the id.
            Folder folder = new Folder(title, id);
            m_folders.Add(folder);
        }

        /// <summary>
        /// Update an already existing item
        /// </summary>
        /// <param name="Name">Unique Identifier</param>
        /// <param name="Title">Display name.</param>
        /// <param name="Description">Description.</param>
        /// <param name="Url">Url to item.</param>
        /// <param name="Extent">The bounding box for the item.</param>
        /// <param name="SpatialReference">The well known ID (WKID) of the 
        /// spatial reference or equivalent string.</param>
        /// <param name="Tags">Descriptive keywords, comma delimited, used to search and group similar items.
        ///                     A tag can contain space characters and must be less than 250 characters in length.</param>
        /// <param name="Username">User id</param>
        /// <param name="Token">The user's or application's authorization token/password.</param>
        /// <param name="filename">filename to publish</param>
        /// <returns>Always null.</returns>
        public String UpdateItem(String Name, String Title, String Description, String Url,
            String Extent, int SpatialReference, String Tags, String Username, String Token, String filename)
        {
            //http://www.arcgis.com/sharing/content/users/<username>/updateItem
            try
            {
                //build the url string
                string URL = GeowarehouseSecureRoot + @"/content/users/" + Username + "/updateItem";
                Uri u = new Uri(URL);

                WebClient wc = new WebClient();

                // Sent as form fields only; the file name is passed as text, so no file content is
                // uploaded by this call.
                NameValueCollection parameters = new NameValueCollection();
                parameters.Add("f", "json");
                parameters.Add("file", filename);
                parameters.Add("item", filename);
                parameters.Add("token", Token);
                parameters.Add("name", Name);
                parameters.Add("type", "");
                parameters.Add("typeKeywords", "Data, Service, Map Service, ArcGIS Server");
                parameters.Add("title", Title);
                parameters.Add("description", Description);
                parameters.Add("url", Url);
                parameters.Add("thumbnailURL", "");
                parameters.Add("extent", Extent);
                parameters.Add("tags", Tags);
                parameters.Add("overwrite", "true");

                Byte[] responseBytes = wc.UploadValues(u, parameters);
                String response = System.Text.Encoding.UTF8.GetString(responseBytes);

                JObject jsonObj = JObject.Parse(response);
                String success = ((jsonObj.Property("success").Value as JValue).Value).ToString();
                // Compares against lowercase "true", while Json.NET renders booleans as "True".
                if (success == "true")
                {
                    String itemId = ((jsonObj.Property("id").Value as JValue).Value).ToString();
                }

            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.Message);
            }
            // The result is always null regardless of the response.
            return null;
        }

        /// <summary>
        /// Move an item	Moves an item to a folder or the root of the user's content.
        /// </summary>
        /// <param name="folderID">The identifier of the target folder. If 
        /// omitted or set to null, the item will be moved to the root of the 
        /// user's content.</param>
        /// <param name="Username">User name</param>
        /// <param name="itemID">The item id.</param>
        /// <param name="Token">The user's or application's authorization token/password.</param>
        ///POST http://myorg.maps.arcgis.com/sharing/rest/content/users/USERNAME/items/ITEM_ID/move
        public void MoveItem(string folderID, string Username, string itemID, string Token)
        {
            try
            {
                //build the url string
                string URL = GeowarehouseSecureRoot + @"/content/users/" + Username + "/items/" +
                                itemID + "/move";
                Uri u = new Uri(URL);

                WebClient wc = new WebClient();

                NameValueCollection parameters = new NameValueCollection();
                parameters.Add("f", "json");
                // A null folder id is sent as an empty field, which the summary says moves the
                // item to the user's root content.
                parameters.Add("folder", folderID);
                parameters.Add("token", Token);

                Byte[] responseBytes = wc.UploadValues(u, parameters);
                String response = System.Text.Encoding.UTF8.GetString(responseBytes);

                JObject jsonObj = JObject.Parse(response);
                String success = ((jsonObj.Property("success").Value as JValue).Value).ToString();
                // Only an explicit "False" is reported; a response with no "success" property
                // throws and is shown by the catch below.
                if (success == "False")
                {
                    MessageBox.Show("Unable to move item to target Folder!");
                }
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.Message, "Error Moving Item to folder");
            }
        }
        #endregion Methods
    }
}
