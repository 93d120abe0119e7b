/*
 * Signals that the portal returned error code 409 to Content.AddItem.
 */
using System;

namespace PublishToArcGISOnline
{
    public class ItemExistsException : Exception
    {
        public ItemExistsException(string message)
            : base(message)
        { }
    }
}
