/*
 * Defines the event argument types and delegate signatures for reporting tag selection, folder
 * creation and entry of advanced publishing details. The outer class holds no state. Each nested
 * argument class stores the values given to its constructor in readonly fields and exposes them
 * through get-only properties, so a handler receives values that cannot be reassigned after the
 * arguments are built.
 */
using System;

namespace PublishToArcGISOnline
{
    /// <summary>
    /// The outer class only scopes the nested types, and its parameterless constructor sets
    /// nothing.
    /// </summary>
    public class EventHandler
    {
        public EventHandler()
        { }

        /// <summary>
        /// Event args that occur on tag selection.
        /// </summary>
        public class TagsSelectedArgs : EventArgs
        {
            /// <summary>
            /// Holds the caller's array itself rather than a copy, so later changes the caller
            /// makes to its elements are seen through SelectedTags.
            /// </summary>
            private readonly string[] m_selectedTags;

            public string[] SelectedTags
            {
                get { return m_selectedTags; }
            }

            public TagsSelectedArgs(string[] selectedTags)
            {
                m_selectedTags = selectedTags;
            }
        }

        /// <summary>
        /// Event args that occur on folder creation.
        /// </summary>
        public class FolderCreatedArgs : EventArgs
        {
            private readonly string m_folderName;

            public string FolderName
            {
                get { return m_folderName; }
            }

            public FolderCreatedArgs(string folderName)
            {
                m_folderName = folderName;
            }
        }

        /// <summary>
        /// Delegate when tags are selected.
        /// </summary>
        public delegate void OnTagsSelectionEventHandler(object sender, TagsSelectedArgs e);

        /// <summary>
        /// Delegate when new folder is selected.
        /// </summary>
        public delegate void OnNewFolderCreationEventHandler(object sender, FolderCreatedArgs e);


        /// <summary>
        /// Event args that occur once advanced details are entered.
        /// </summary>
        public class AdvancedDetailsEnteredArgs : EventArgs
        {
            private readonly string m_folderID;
            private readonly string m_folderName;
            private readonly string m_group;
            private readonly string m_credit;
            private readonly bool m_isNewFolder;
            public string FolderID
            {
                get { return m_folderID; }
            }
            public string FolderName
            {
                get { return m_folderName; }
            }
            public string Group
            {
                get { return m_group; }
            }
            public string Credit
            {
                get { return m_credit; }
            }

            public bool IsNewFolder
            {
                get { return m_isNewFolder; }
            }

            /// <summary>
            /// The values are taken by position, in the order folder ID, folder name, group,
            /// credit, then the flag. Since the first four are all strings, swapping two of them
            /// compiles without error.
            /// </summary>
            public AdvancedDetailsEnteredArgs(string folderID, string folderName, string group, string credit, bool isNewFolder)
            {
                m_folderID = folderID;
                m_folderName = folderName;
                m_group = group;
                m_credit = credit;
                m_isNewFolder = isNewFolder;
            }
        }

        /// <summary>
        /// Delegate when advanced options are entered.
        /// </summary>
        public delegate void OnAdvancedDetailsEnteredEventHandler(object sender, AdvancedDetailsEnteredArgs e);
    }
}
