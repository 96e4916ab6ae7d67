/*
 * Code-behind for a user control whose load handler is empty, so it contributes only its markup.
 */
using System;

namespace Renlavex.JSONAPI.Extras.CONTROLTEMPLATES.Renlavex.JSONAPI.Extras
{

    public class jQuery : System.Web.UI.UserControl
    {
        protected void Page_Load(object sender, EventArgs e)
        {

        }
    }
}
