using System.Reflection;
using System.Runtime.InteropServices;

[assembly: AssemblyTitle("EvreMex")]
[assembly: AssemblyDescription("OneGradePlus Installer")]
[assembly: AssemblyProduct("OneGradePlus Installer")]
[assembly: ComVisible(false)]

// The installer's version (InstallActions.GetApplicationVersion) is read from here and written to
// the registry as ProductVersion.
[assembly: AssemblyVersion("1.0.0.0")]
[assembly: AssemblyFileVersion("1.0.0.0")]

[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("EvreMexPlus.Tests")]
