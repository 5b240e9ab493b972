// Stand-in for Microsoft.Owin.Security.dll: the default sign-in type kept in the builder's properties.
namespace Owin
{
    public static class AppBuilderSecurityExtensions
    {
        public static void SetDefaultSignInAsAuthenticationType(this IAppBuilder app, string authenticationType)
        {
            app.Properties["Microsoft.Owin.Security.Constants.DefaultSignInAsAuthenticationType"] = authenticationType;
        }
    }
}
