/*
 * Gets a portal token by asking for a user name and password, and keeps it in static fields so
 * that every later instance in the process reuses it without asking again. The constructor checks
 * the static token and runs the modal sign-in loop only while that token is empty. It then copies
 * the static values into its read-only properties. The sign-in loop posts the credentials as a
 * form to generateToken and parses the JSON reply, repeating until a token comes back or the
 * dialog is cancelled.
 */
using System;
using System.Collections.Specialized;
using System.Drawing;
using System.Net;
using System.Text;
using System.Windows.Forms;
using Newtonsoft.Json.Linq;
using PublishToArcGISOnline;

namespace PublishToArcGISOnlineUI
{
    /// <summary>
    /// The portal sign-in as SharePlanPackage reads it: a token and user name once signed in.
    /// </summary>
    public class AGOLSignIn
    {
        // The sign-in is kept for the rest of the session, so a later publish does not ask again.
        private static string s_token;
        private static string s_username;

        public AGOLSignIn()
        {
            // After a cancelled sign-in the static token is still empty, so the next instance
            // shows the dialog again.
            if (String.IsNullOrEmpty(s_token))
            {
                SignIn();
            }
            // These values are copied per instance, and IsSignedIn reports on the copies, so it is
            // false when the user cancelled.
            Token = s_token;
            Username = s_username;
        }

        public string Token { get; private set; }

        public string Username { get; private set; }

        public bool IsSignedIn()
        {
            return !String.IsNullOrEmpty(Token);
        }

        /// <summary>
        /// Asks for a user name and password until the portal's generateToken gives a token or the user cancels.
        /// </summary>
        private static void SignIn()
        {
            using (Form form = new Form())
            {
                TextBox txtUsername = new TextBox { Name = "txtUsername", Location = new Point(100, 15), Width = 180 };
                TextBox txtPassword = new TextBox { Name = "txtPassword", Location = new Point(100, 45), Width = 180, UseSystemPasswordChar = true };
                Button btnSignIn = new Button { Name = "btnSignIn", Text = "Sign In", Location = new Point(124, 80), DialogResult = DialogResult.OK };
                Button btnCancel = new Button { Name = "btnCancel", Text = "Cancel", Location = new Point(205, 80), DialogResult = DialogResult.Cancel };
                form.Text = "Sign In";
                form.FormBorderStyle = FormBorderStyle.FixedDialog;
                form.StartPosition = FormStartPosition.CenterScreen;
                form.MinimizeBox = form.MaximizeBox = false;
                form.ClientSize = new Size(300, 115);
                form.Controls.AddRange(new Control[] { new Label { Text = "User name:", Location = new Point(12, 18), AutoSize = true }, txtUsername,
                    new Label { Text = "Password:", Location = new Point(12, 48), AutoSize = true }, txtPassword, btnSignIn, btnCancel });
                form.AcceptButton = btnSignIn;
                form.CancelButton = btnCancel;

                // The same form is shown each time round the loop, so the typed name and password
                // remain after a failure. Cancel, Escape or closing the window ends the loop and
                // leaves the static fields as they were.
                while (form.ShowDialog() == DialogResult.OK)
                {
                    try
                    {
                        NameValueCollection parameters = new NameValueCollection();
                        parameters.Add("f", "json");
                        parameters.Add("username", txtUsername.Text);
                        parameters.Add("password", txtPassword.Text);
                        parameters.Add("expiration", "20160");
                        JObject response = JObject.Parse(Encoding.UTF8.GetString(
                            new WebClient().UploadValues(Content.GeowarehouseSecureRoot + "/generateToken", parameters)));
                        // A reply without a token is a refusal: its error.message is shown when
                        // present, otherwise a fixed text is shown, and the dialog comes back.
                        if (response["token"] != null)
                        {
                            s_token = (string)response["token"];
                            s_username = txtUsername.Text;
                            return;
                        }
                        MessageBox.Show((string)response.SelectToken("error.message") ?? "Unable to sign in.", "Sign In");
                    }
                    catch (Exception ex)
                    {
                        // Network failures and replies that are not JSON also show a message and
                        // return to the dialog.
                        MessageBox.Show(ex.Message, "Sign In");
                    }
                }
            }
        }
    }
}
