/*
 * Builds one instance of each concrete class that derives from T. The classes are found either in
 * every DLL beside the executing assembly or only in the assembly that declares T, and each is
 * given the same constructor arguments.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;

namespace Melvevan.Libraries.VelviTia.Extensions
{
    /// <summary>
    /// Reflection class used to find classes that derive from a provided object...
    /// </summary>
    public sealed class ReflectiveEnumerator
    {
        public ReflectiveEnumerator()
        {
        }

        /// <summary>
        /// Only true subclasses qualify: IsSubclassOf excludes T itself and does not match classes
        /// that merely implement an interface T.
        /// </summary>
        public static IEnumerable<T> GetEnumerableOfType<T>(bool bLookInDlls, params object[] constructorArgs) where T : class
        {
            List<T> objects = new List<T>();

            if (bLookInDlls)
            {
                string sLocation = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);

                foreach (string sFile in Directory.GetFileSystemEntries(sLocation, "*.dll"))
                {
                    try
                    {
                        // Any failure loading a file, listing its types or constructing an
                        // instance is swallowed. The rest of that DLL's types are then skipped.
                        Assembly oAssembly = Assembly.LoadFrom(sFile);

                        foreach (Type myType in oAssembly.GetTypes().Where(myType => myType.IsClass && ! myType.IsAbstract && myType.IsSubclassOf(typeof(T))))
                        {
                            objects.Add((T) Activator.CreateInstance(myType, constructorArgs));
                        }
                    }
                    catch {}
                }
            }
            else
            {
                // This branch has no try, so a constructor mismatch throws to the caller.
                foreach (Type myType in Assembly.GetAssembly(typeof(T)).GetTypes().Where(myType => myType.IsClass && !myType.IsAbstract && myType.IsSubclassOf(typeof(T))))
                {
                    objects.Add((T)Activator.CreateInstance(myType, constructorArgs));
                }
            }
            return objects;
        }
    }
}
