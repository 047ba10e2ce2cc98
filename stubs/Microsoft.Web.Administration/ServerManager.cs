// Stands in for IIS's configuration API (Microsoft.Web.Administration), which no registry here
// serves and which needs an IIS server: only the members that IISVistaUtilities calls. It reads
// and writes an applicationHost.config-style file, whose path IIS_APPHOST_CONFIG gives.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.Web.Administration
{
    public class ServerManager : IDisposable
    {
        private readonly string path = Environment.GetEnvironmentVariable("IIS_APPHOST_CONFIG");
        private readonly XDocument config;

        public ServerManager()
        {
            config = XDocument.Load(path);
        }

        public IList<Site> Sites
        {
            get { return config.Descendants("sites").Elements("site").Select(e => new Site(e)).ToList(); }
        }

        public void CommitChanges()
        {
            config.Save(path);
        }

        // The file is read whole when the manager is made, so no handle is left to release.
        public void Dispose()
        {
        }
    }

    // An element of the configuration file, and the children that it keys by their path.
    public class ConfigurationElement
    {
        internal ConfigurationElement(XElement element)
        {
            Element = element;
        }

        internal XElement Element { get; private set; }

        internal XElement Child(string name, string path)
        {
            return Element.Elements(name).FirstOrDefault(e => (string)e.Attribute("path") == path);
        }

        internal XElement AddChild(string name, params XAttribute[] attributes)
        {
            XElement child = new XElement(name, attributes);
            Element.Add(child);
            return child;
        }
    }

    public class Site : ConfigurationElement
    {
        internal Site(XElement element) : base(element) { }

        public ApplicationCollection Applications
        {
            get { return new ApplicationCollection(Element); }
        }
    }

    public class ApplicationCollection : ConfigurationElement
    {
        internal ApplicationCollection(XElement site) : base(site) { }

        public Application this[string path]
        {
            get
            {
                XElement found = Child("application", path);
                return found == null ? null : new Application(found);
            }
        }

        /// <summary>
        /// This stub adds the application even when one with the same path already exists, unlike
        /// IIS, whose configuration system rejects a duplicate key with an exception.
        /// </summary>
        public Application Add(string path, string physicalPath)
        {
            Application application = new Application(AddChild("application", new XAttribute("path", path)));
            application.VirtualDirectories.Add("/", physicalPath);
            return application;
        }
    }

    public class Application : ConfigurationElement
    {
        internal Application(XElement element) : base(element) { }

        public VirtualDirectoryCollection VirtualDirectories
        {
            get { return new VirtualDirectoryCollection(Element); }
        }
    }

    public class VirtualDirectoryCollection : ConfigurationElement
    {
        internal VirtualDirectoryCollection(XElement application) : base(application) { }

        public VirtualDirectory this[string path]
        {
            get
            {
                XElement found = Child("virtualDirectory", path);
                return found == null ? null : new VirtualDirectory(found);
            }
        }

        public void Remove(VirtualDirectory virtualDirectory)
        {
            virtualDirectory.Element.Remove();
        }

        /// <summary>
        /// As with applications, this stub appends a duplicate path without any check, where IIS
        /// would throw.
        /// </summary>
        public VirtualDirectory Add(string path, string physicalPath)
        {
            return new VirtualDirectory(AddChild("virtualDirectory", new XAttribute("path", path), new XAttribute("physicalPath", physicalPath)));
        }
    }

    public class VirtualDirectory : ConfigurationElement
    {
        internal VirtualDirectory(XElement element) : base(element) { }
    }
}
