// Stand-in for Microsoft.Web.Administration (IIS), which these machines lack. Only the members
// the installers call. Sites, application pools, applications and location settings are kept in
// an applicationHost.config-shaped XML file: $IIS_APPLICATIONHOST_CONFIG, else
// <CommonApplicationData>/IIS/applicationHost.config. A missing file starts as a fresh IIS
// ("Default Web Site" on port 80, pool "DefaultAppPool"). Changes are written on CommitChanges.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Xml.Linq;

namespace Microsoft.Web.Administration
{
    public enum ManagedPipelineMode { Integrated = 0, Classic = 1 }

    public sealed class ServerManager : IDisposable
    {
        private readonly string configPath;
        private readonly XDocument document;
        private readonly List<Configuration> webConfigurations = new List<Configuration>();

        public ServerManager()
        {
            configPath = Environment.GetEnvironmentVariable("IIS_APPLICATIONHOST_CONFIG");
            if (string.IsNullOrEmpty(configPath))
                configPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "IIS", "applicationHost.config");
            document = File.Exists(configPath) ? XDocument.Load(configPath) : NewApplicationHost();
        }

        private static XDocument NewApplicationHost()
        {
            // The path is written already expanded, from the drive of the current directory, where
            // the file that IIS writes itself keeps the literal %SystemDrive%\inetpub\wwwroot.
            string root = Path.Combine(Path.GetPathRoot(Environment.CurrentDirectory), "inetpub", "wwwroot");
            return new XDocument(new XElement("configuration",
                new XElement("system.applicationHost",
                    new XElement("applicationPools", new XElement("add", new XAttribute("name", "DefaultAppPool"), new XAttribute("managedRuntimeVersion", "v4.0"))),
                    new XElement("sites", NewSite("Default Web Site", 1, "http", "*:80:", root)))));
        }

        internal static XElement NewSite(string name, int id, string protocol, string bindingInformation, string physicalPath)
        {
            return new XElement("site", new XAttribute("name", name), new XAttribute("id", id),
                new XElement("application", new XAttribute("path", "/"),
                    new XElement("virtualDirectory", new XAttribute("path", "/"), new XAttribute("physicalPath", physicalPath))),
                new XElement("bindings", new XElement("binding", new XAttribute("protocol", protocol), new XAttribute("bindingInformation", bindingInformation))));
        }

        private XElement Host { get { return document.Root.Element("system.applicationHost"); } }

        public SiteCollection Sites { get { return new SiteCollection(Host.Element("sites")); } }

        public ApplicationPoolCollection ApplicationPools { get { return new ApplicationPoolCollection(Host.Element("applicationPools")); } }

        public Configuration GetApplicationHostConfiguration()
        {
            return new Configuration(document.Root);
        }

        /// <summary>The web.config of "Site/app" (or "Site"): the file in the application's physical folder.</summary>
        public Configuration GetWebConfiguration(string siteAndAppName)
        {
            string[] parts = siteAndAppName.Split(new[] { '/' }, 2);
            Site site = Sites[parts[0]];
            if (site == null)
                throw new ArgumentException("Site '" + parts[0] + "' does not exist");
            string appPath = "/" + (parts.Length > 1 ? parts[1] : "");
            Application app = site.Applications.FirstOrDefault(a => string.Equals(a.Path, appPath, StringComparison.OrdinalIgnoreCase));
            if (app == null)
                throw new ArgumentException("Application '" + siteAndAppName + "' does not exist");
            string folder = app.VirtualDirectories.First(v => v.Path == "/").PhysicalPath;
            // Windows file names ignore case: an existing Web.config is the one used.
            string file = Directory.Exists(folder) ? Directory.GetFiles(folder).FirstOrDefault(f => string.Equals(Path.GetFileName(f), "web.config", StringComparison.OrdinalIgnoreCase)) : null;
            if (file == null)
                file = Path.Combine(folder, "web.config");
            var document = File.Exists(file) ? XDocument.Load(file) : new XDocument(new XElement("configuration"));
            var config = new Configuration(document.Root) { FilePath = file };
            webConfigurations.Add(config);
            return config;
        }

        public void CommitChanges()
        {
            Directory.CreateDirectory(Path.GetDirectoryName(configPath));
            document.Save(configPath);
            foreach (Configuration config in webConfigurations)
                config.Root.Document.Save(config.FilePath);
        }

        public void Dispose() { }
    }

    public sealed class SiteCollection : IEnumerable<Site>
    {
        private readonly XElement element;
        internal SiteCollection(XElement element) { this.element = element; }

        public int Count { get { return element.Elements("site").Count(); } }

        /// <summary>Null when no site has this name (compared ignoring case, as IIS does).</summary>
        public Site this[string name]
        {
            get { return this.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)); }
        }

        public Site Add(string name, string bindingProtocol, string bindingInformation, string physicalPath)
        {
            if (this[name] != null)
                throw new InvalidOperationException("Cannot add duplicate collection entry of type 'site' with unique key attribute 'name' set to '" + name + "'");
            int id = element.Elements("site").Select(s => (int)s.Attribute("id")).DefaultIfEmpty(0).Max() + 1;
            XElement site = ServerManager.NewSite(name, id, bindingProtocol, bindingInformation, physicalPath);
            element.Add(site);
            return new Site(site);
        }

        public IEnumerator<Site> GetEnumerator() { return element.Elements("site").Select(e => new Site(e)).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public sealed class Site
    {
        private readonly XElement element;
        internal Site(XElement element) { this.element = element; }

        public string Name { get { return (string)element.Attribute("name"); } }
        public ApplicationCollection Applications { get { return new ApplicationCollection(element); } }
        public BindingCollection Bindings { get { return new BindingCollection(element.Element("bindings")); } }

        public ApplicationDefaults ApplicationDefaults
        {
            get
            {
                XElement defaults = element.Element("applicationDefaults");
                if (defaults == null)
                    element.Add(defaults = new XElement("applicationDefaults"));
                return new ApplicationDefaults(defaults);
            }
        }
    }

    public sealed class ApplicationDefaults
    {
        private readonly XElement element;
        internal ApplicationDefaults(XElement element) { this.element = element; }

        public string ApplicationPoolName
        {
            get { return (string)element.Attribute("applicationPool"); }
            set { element.SetAttributeValue("applicationPool", value); }
        }
    }

    public sealed class ApplicationCollection : IEnumerable<Application>
    {
        private readonly XElement site;
        internal ApplicationCollection(XElement site) { this.site = site; }

        public Application Add(string path, string physicalPath)
        {
            if (this.Any(a => string.Equals(a.Path, path, StringComparison.OrdinalIgnoreCase)))
                throw new InvalidOperationException("Cannot add duplicate collection entry of type 'application' with unique key attribute 'path' set to '" + path + "'");
            var app = new XElement("application", new XAttribute("path", path),
                new XElement("virtualDirectory", new XAttribute("path", "/"), new XAttribute("physicalPath", physicalPath)));
            site.Elements("application").Last().AddAfterSelf(app);
            return new Application(app);
        }

        public IEnumerator<Application> GetEnumerator() { return site.Elements("application").Select(e => new Application(e)).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public sealed class Application
    {
        private readonly XElement element;
        internal Application(XElement element) { this.element = element; }

        public string Path { get { return (string)element.Attribute("path"); } }

        public string ApplicationPoolName
        {
            get { return (string)element.Attribute("applicationPool"); }
            set { element.SetAttributeValue("applicationPool", value); }
        }

        public IEnumerable<VirtualDirectory> VirtualDirectories
        {
            get { return element.Elements("virtualDirectory").Select(e => new VirtualDirectory(e)).ToList(); }
        }
    }

    public sealed class VirtualDirectory
    {
        private readonly XElement element;
        internal VirtualDirectory(XElement element) { this.element = element; }

        public string Path { get { return (string)element.Attribute("path"); } }

        public string PhysicalPath
        {
            get { return (string)element.Attribute("physicalPath"); }
            set { element.SetAttributeValue("physicalPath", value); }
        }
    }

    public sealed class BindingCollection : IEnumerable<Binding>
    {
        private readonly XElement element;
        internal BindingCollection(XElement element) { this.element = element; }

        public IEnumerator<Binding> GetEnumerator() { return element.Elements("binding").Select(e => new Binding(e)).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public sealed class Binding
    {
        private readonly XElement element;
        internal Binding(XElement element) { this.element = element; }

        /// <summary>From bindingInformation "address:port:host"; "*" is any address. Null for a non-IP binding.</summary>
        public IPEndPoint EndPoint
        {
            get
            {
                string[] parts = ((string)element.Attribute("bindingInformation") ?? "").Split(':');
                IPAddress address;
                int port;
                if (parts.Length < 2 || !int.TryParse(parts[1], out port))
                    return null;
                if (parts[0] == "*" || parts[0] == "")
                    address = IPAddress.Any;
                else if (!IPAddress.TryParse(parts[0], out address))
                    return null;
                return new IPEndPoint(address, port);
            }
        }
    }

    public sealed class ApplicationPoolCollection : IEnumerable<ApplicationPool>
    {
        private readonly XElement element;
        internal ApplicationPoolCollection(XElement element) { this.element = element; }

        public ApplicationPool Add(string name)
        {
            if (this.Any(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase)))
                throw new InvalidOperationException("Cannot add duplicate collection entry of type 'add' with unique key attribute 'name' set to '" + name + "'");
            var pool = new XElement("add", new XAttribute("name", name));
            element.Add(pool);
            return new ApplicationPool(pool);
        }

        public IEnumerator<ApplicationPool> GetEnumerator() { return element.Elements("add").Select(e => new ApplicationPool(e)).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public sealed class ApplicationPool
    {
        private readonly XElement element;
        internal ApplicationPool(XElement element) { this.element = element; }

        public string Name { get { return (string)element.Attribute("name"); } }

        public string ManagedRuntimeVersion
        {
            // Only the pool's own attribute is read, so a pool without it gives null here, where
            // IIS falls back on applicationPoolDefaults.
            get { return (string)element.Attribute("managedRuntimeVersion"); }
            set { element.SetAttributeValue("managedRuntimeVersion", value); }
        }

        public bool Enable32BitAppOnWin64
        {
            get { return (bool?)element.Attribute("enable32BitAppOnWin64") ?? false; }
            set { element.SetAttributeValue("enable32BitAppOnWin64", value.ToString().ToLowerInvariant()); }
        }

        public ManagedPipelineMode ManagedPipelineMode
        {
            get { return (string)element.Attribute("managedPipelineMode") == "Classic" ? ManagedPipelineMode.Classic : ManagedPipelineMode.Integrated; }
            set { element.SetAttributeValue("managedPipelineMode", value.ToString()); }
        }
    }

    /// <summary>applicationHost.config or a web.config.</summary>
    public sealed class Configuration
    {
        internal readonly XElement Root;
        internal string FilePath;
        internal Configuration(XElement root) { Root = root; }

        /// <summary>
        /// Any path is made as nested elements, while the real API throws for a section its schema
        /// does not define.
        /// </summary>
        public ConfigurationSection GetSection(string sectionPath)
        {
            return new ConfigurationSection(Element(Root, sectionPath));
        }

        /// <summary>The section inside &lt;location path="Site/app"&gt;, made when absent.</summary>
        public ConfigurationSection GetSection(string sectionPath, string locationPath)
        {
            XElement location = Root.Elements("location").FirstOrDefault(l => string.Equals((string)l.Attribute("path"), locationPath, StringComparison.OrdinalIgnoreCase));
            if (location == null)
                Root.Add(location = new XElement("location", new XAttribute("path", locationPath)));
            return new ConfigurationSection(Element(location, sectionPath));
        }

        private static XElement Element(XElement parent, string path)
        {
            foreach (string name in path.Split('/'))
            {
                XElement child = parent.Element(name);
                if (child == null)
                    parent.Add(child = new XElement(name));
                parent = child;
            }
            return parent;
        }
    }

    public sealed class ConfigurationSection
    {
        private readonly XElement element;
        internal ConfigurationSection(XElement element) { this.element = element; }

        public object this[string attributeName]
        {
            // Gives the raw attribute string, or null when it is absent, whereas the real indexer
            // returns the type that the schema gives the attribute (a bool for a boolean) and the
            // schema's default when the attribute is unset.
            get { return (string)element.Attribute(attributeName); }
            set { element.SetAttributeValue(attributeName, value is bool ? value.ToString().ToLowerInvariant() : value); }
        }
    }
}
