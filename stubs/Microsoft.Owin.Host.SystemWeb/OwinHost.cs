// Stand-in for Microsoft.Owin.Host.SystemWeb.dll: OwinHttpModule runs the application's OWIN start-up (named by the
// appSetting owin:AppStartup or [assembly: OwinStartup]) once, and GetOwinContext gives each request an OWIN context.
// Registered middleware is kept in a list; no middleware runs (a plain stand-in for sign-in).
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Linq;
using System.Web;
using System.Web.Compilation;
using Microsoft.Owin;
using Owin;

namespace Microsoft.Owin.Host.SystemWeb
{
    public class OwinHttpModule : IHttpModule
    {
        static readonly object Gate = new object();
        static bool started;
        public static readonly AppBuilder App = new AppBuilder();

        public void Init(HttpApplication context)
        {
            lock (Gate)
            {
                if (started) return;
                started = true;
                Type type = null;
                var name = ConfigurationManager.AppSettings["owin:AppStartup"];
                if (!string.IsNullOrEmpty(name)) type = BuildManager.GetType(name, true);
                else
                    foreach (var a in BuildManager.GetReferencedAssemblies().Cast<System.Reflection.Assembly>())
                        type = type ?? a.GetCustomAttributes(typeof(OwinStartupAttribute), false).Cast<OwinStartupAttribute>().FirstOrDefault()?.StartupType;
                if (type != null) type.GetMethod("Configuration").Invoke(Activator.CreateInstance(type), new object[] { App });
            }
        }

        public void Dispose() { }
    }

    public class AppBuilder : IAppBuilder
    {
        public IDictionary<string, object> Properties { get; } = new Dictionary<string, object>();
        public List<object> Middleware { get; } = new List<object>();
        public IAppBuilder Use(object middleware, params object[] args) { Middleware.Add(middleware); return this; }
        /// <summary>
        /// Always null here, unlike Katana's AppBuilder, which compiles the registered middleware
        /// into a delegate of the requested type.
        /// </summary>
        public object Build(Type returnType) => null;
        public IAppBuilder New() => new AppBuilder();
    }
}

namespace System.Web
{
    public static class HttpContextBaseExtensions
    {
        public static IOwinContext GetOwinContext(this HttpContextBase context)
        {
            // A missing environment is made empty and kept for the request, where Katana's
            // GetOwinContext throws InvalidOperationException instead.
            if (!(context.Items["owin.Environment"] is IDictionary<string, object> env))
                context.Items["owin.Environment"] = env = new Dictionary<string, object>(StringComparer.Ordinal);
            return new OwinContext(env);
        }
    }
}
