namespace DalreBex.Base
{
    /// <summary>
    /// The base class of the project's pages.
    /// </summary>
    public class Page : System.Web.UI.Page
    {
    }
}
