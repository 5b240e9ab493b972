// Stand-in for dotless (dotless.Core.dll), which can't be had here: a small LESS engine that handles
// what a plain theme file uses: // and /* */ comments, @variable declarations (a variable may name
// another), their use in values, and nested rule blocks (flattened into descendant selectors, after their parent's rule).
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using dotless.Core.configuration;

namespace dotless.Core
{
    public interface ILessEngine
    {
        string TransformToCss(string source, string fileName);
    }

    public class EngineFactory
    {
        private readonly DotlessConfiguration configuration;

        public EngineFactory(DotlessConfiguration configuration) { this.configuration = configuration; }

        public ILessEngine GetEngine() { return new LessEngine(configuration.MinifyOutput); }

        private class LessEngine : ILessEngine
        {
            private readonly bool minify;
            /// <summary>
            /// Variables live in one table for the whole engine, so a variable declared inside a
            /// nested block is visible everywhere afterwards and a later declaration replaces an
            /// earlier one; in LESS, a variable declared in a block is visible only inside that
            /// block.
            /// </summary>
            private readonly Dictionary<string, string> variables = new Dictionary<string, string>();

            public LessEngine(bool minify) { this.minify = minify; }

            public string TransformToCss(string source, string fileName)
            {
                source = Regex.Replace(source, @"/\*.*?\*/", "", RegexOptions.Singleline);
                source = Regex.Replace(source, @"(?<!:)//[^\n]*", "");
                var css = new StringBuilder();
                int i = 0;
                ParseBlock(source, ref i, new List<string>(), css);
                return css.ToString();
            }

            // Reads declarations and rules up to the closing brace of the current block.
            private void ParseBlock(string s, ref int i, List<string> selectors, StringBuilder css)
            {
                var declarations = new List<string>();
                var buffer = new StringBuilder();
                var nested = new StringBuilder();
                while (i < s.Length)
                {
                    char c = s[i++];
                    if (c == ';' || c == '}')
                    {
                        string text = buffer.ToString().Trim();
                        buffer.Clear();
                        if (text.StartsWith("@") && text.Contains(":"))
                        {
                            int colon = text.IndexOf(':');
                            variables[text.Substring(0, colon).Trim()] = text.Substring(colon + 1).Trim();
                        }
                        else if (text.Length > 0)
                            declarations.Add(text);
                        if (c == '}') break;
                    }
                    else if (c == '{')
                    {
                        var inner = buffer.ToString().Split(',').Select(x => x.Trim()).Where(x => x.Length > 0).ToList();
                        buffer.Clear();
                        var full = selectors.Count == 0 ? inner : selectors.SelectMany(p => inner.Select(n => n.StartsWith("&") ? p + n.Substring(1) : p + " " + n)).ToList();
                        ParseBlock(s, ref i, full, nested);
                    }
                    else buffer.Append(c);
                }
                if (selectors.Count > 0 && declarations.Count > 0)
                {
                    string sep = minify ? "" : "\n  ";
                    css.Append(string.Join(minify ? "," : ", ", selectors)).Append(minify ? "{" : " {");
                    css.Append(string.Join(";", declarations.Select(d => sep + Resolve(d))));
                    css.Append(minify ? "}" : ";\n}\n");
                }
                css.Append(nested);
            }

            private string Resolve(string declaration)
            {
                for (int depth = 0; depth < 10 && declaration.Contains("@"); depth++)
                    declaration = Regex.Replace(declaration, @"@[\w-]+", m => variables.TryGetValue(m.Value, out var v) ? v : m.Value);
                return minify ? Regex.Replace(declaration, @"\s*:\s*", ":") : declaration;
            }
        }
    }
}
