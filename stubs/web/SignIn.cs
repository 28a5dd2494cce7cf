// Stand-in for the site's sign-in, which is not rebuilt here: every session is signed in as the user
// and with the culture that the settings SignInUserCode and SignInCulture in Web.config name.
using System;
using System.Configuration;
using System.Globalization;
using System.Web;

namespace DalreBex.SignIn
{
    public class SignInStandIn : IHttpModule
    {
        public void Init(HttpApplication application)
        {
            application.PostAcquireRequestState += SignIn;
        }

        private static void SignIn(object sender, EventArgs e)
        {
            var session = ((HttpApplication)sender).Context.Session;
            if (session != null && session["UserCode"] == null)
            {
                session["UserCode"] = ConfigurationManager.AppSettings["SignInUserCode"];
                session["culture"] = new CultureInfo(ConfigurationManager.AppSettings["SignInCulture"]);
            }
        }

        public void Dispose()
        {
        }
    }
}
