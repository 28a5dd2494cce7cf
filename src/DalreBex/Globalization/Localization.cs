using System.Reflection;
using System.Resources;

namespace DalreBex.Globalization
{
    /// <summary>
    /// The strings of a page, from the resource that LocalResource names in ExcutingAssembly, in the
    /// current UI culture.
    /// </summary>
    public class Localization
    {
        public string LocalResource { get; set; }

        public Assembly ExcutingAssembly { get; set; }

        public ResourceManager LocalResourceManager
        {
            get { return new ResourceManager(LocalResource, ExcutingAssembly); }
        }
    }
}
