/*
 * Reports whether the entry assembly's configuration file, named as the assembly's path plus
 * ".config", exists on disk.
 */
using System.IO;
using System.Reflection;

namespace Obnolix.ApiWrapper
{
    class ConfigurationManagerHelper
    {
        public static bool Exists()
        {
            return Exists(Assembly.GetEntryAssembly());
        }

        public static bool Exists(Assembly assembly)
        {
            return File.Exists(assembly.Location + ".config");
        }
    }
}
