// Stand-in for dotless (dotless.Core.dll), the LESS-to-CSS compiler, which can't be had here:
// the configuration members that SELDEVEX.ThemeHelper sets.
namespace dotless.Core.configuration
{
    public class DotlessConfiguration
    {
        public bool CacheEnabled { get; set; }
        public bool DisableUrlRewriting { get; set; }
        public bool Web { get; set; }
        public bool MinifyOutput { get; set; }

        public static DotlessConfiguration GetDefault() { return new DotlessConfiguration { CacheEnabled = true }; }
    }
}
