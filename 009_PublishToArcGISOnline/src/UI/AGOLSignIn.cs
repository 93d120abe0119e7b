using System;

namespace PublishToArcGISOnlineUI
{
    /// <summary>
    /// The portal sign-in as SharePlanPackage reads it: a token and user name once signed in.
    /// </summary>
    public class AGOLSignIn
    {
        public AGOLSignIn()
        {
        }

        public string Token { get; private set; }

        public string Username { get; private set; }

        public bool IsSignedIn()
        {
            return !String.IsNullOrEmpty(Token);
        }
    }
}
