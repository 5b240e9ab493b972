// Stand-in for Kendo.Mvc (Kendo UI for ASP.NET MVC): the grid's DataSourceRequest, its model binder, DataSourceResult and
// ToDataSourceResult, which filters, sorts and pages a list on the server. Written from the callers in 011_BrileDor.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Web.Mvc;
using Kendo.Mvc.UI;

namespace Kendo.Mvc
{
    public interface IFilterDescriptor { }

    public enum FilterCompositionLogicalOperator { And, Or }

    public class FilterDescriptor : IFilterDescriptor
    {
        public string Member { get; set; }
        /// <summary>
        /// Here this is the grid's short string as the binder reads it, such as eq or contains.
        /// Kendo's own FilterDescriptor holds a FilterOperator enum value instead.
        /// </summary>
        public string Operator { get; set; }
        public object Value { get; set; }
    }

    public class CompositeFilterDescriptor : IFilterDescriptor
    {
        public FilterCompositionLogicalOperator LogicalOperator { get; set; }
        public IList<IFilterDescriptor> FilterDescriptors { get; } = new List<IFilterDescriptor>();
    }

    public class SortDescriptor
    {
        public string Member { get; set; }
        public ListSortDirection SortDirection { get; set; }
    }
}

namespace Kendo.Mvc.UI
{
    public class DataSourceRequest
    {
        public int Page { get; set; }
        public int PageSize { get; set; }
        public IList<SortDescriptor> Sorts { get; set; } = new List<SortDescriptor>();
        public IList<IFilterDescriptor> Filters { get; set; } = new List<IFilterDescriptor>();
    }

    public class DataSourceResult
    {
        public IEnumerable Data { get; set; }
        public int Total { get; set; }
        public object Errors { get; set; }
    }

    /// <summary>Binds the grid's query (page, pageSize, sort "A-asc~B-desc", filter "A~eq~'x'~and~(B~gt~1~or~C~contains~'y')").</summary>
    [AttributeUsage(AttributeTargets.Parameter | AttributeTargets.Class)]
    public class DataSourceRequestAttribute : CustomModelBinderAttribute, IModelBinder
    {
        public override IModelBinder GetBinder() => this;

        public object BindModel(ControllerContext controllerContext, ModelBindingContext bindingContext)
        {
            string Get(string k) => bindingContext.ValueProvider.GetValue(k)?.AttemptedValue;
            var r = new DataSourceRequest();
            int.TryParse(Get("page"), out var page); r.Page = page;
            int.TryParse(Get("pageSize"), out var size); r.PageSize = size;
            foreach (var s in (Get("sort") ?? "").Split(new[] { '~' }, StringSplitOptions.RemoveEmptyEntries))
            {
                var i = s.LastIndexOf('-');
                r.Sorts.Add(new SortDescriptor { Member = i < 0 ? s : s.Substring(0, i), SortDirection = i > 0 && s.Substring(i + 1) == "desc" ? ListSortDirection.Descending : ListSortDirection.Ascending });
            }
            var f = Get("filter");
            if (!string.IsNullOrEmpty(f)) { int p = 0; r.Filters.Add(ParseFilter(f, ref p)); }
            return r;
        }

        static IFilterDescriptor ParseFilter(string s, ref int p)
        {
            var c = new CompositeFilterDescriptor();
            while (p < s.Length && s[p] != ')')
            {
                if (s[p] == '(') { p++; c.FilterDescriptors.Add(ParseFilter(s, ref p)); p++; }
                else
                {
                    var member = Token(s, ref p); p++;
                    var op = Token(s, ref p); p++;
                    c.FilterDescriptors.Add(new FilterDescriptor { Member = member, Operator = op, Value = Value(s, ref p) });
                }
                if (p < s.Length && s[p] == '~') { p++; c.LogicalOperator = Token(s, ref p) == "or" ? FilterCompositionLogicalOperator.Or : FilterCompositionLogicalOperator.And; p++; }
            }
            return c.FilterDescriptors.Count == 1 ? c.FilterDescriptors[0] : c;
        }

        static string Token(string s, ref int p)
        {
            int start = p;
            while (p < s.Length && s[p] != '~' && s[p] != ')') p++;
            return s.Substring(start, p - start);
        }

        static object Value(string s, ref int p)
        {
            if (p < s.Length && s[p] == '\'')
            {
                var sb = new System.Text.StringBuilder();
                for (p++; p < s.Length; p++)
                {
                    if (s[p] == '\'') { if (p + 1 < s.Length && s[p + 1] == '\'') { sb.Append('\''); p++; } else { p++; break; } }
                    else sb.Append(s[p]);
                }
                return sb.ToString();
            }
            var t = Token(s, ref p);
            if (t.StartsWith("datetime")) return DateTime.Parse(t.Substring(8).Trim('\''), CultureInfo.InvariantCulture);
            if (t == "true" || t == "false") return t == "true";
            if (t == "null") return null;
            return decimal.TryParse(t, NumberStyles.Any, CultureInfo.InvariantCulture, out var d) ? (object)d : t;
        }
    }
}

namespace Kendo.Mvc.Extensions
{
    public static class QueryableExtensions
    {
        public static DataSourceResult ToDataSourceResult(this IEnumerable enumerable, DataSourceRequest request, ModelStateDictionary modelState)
        {
            var result = enumerable.ToDataSourceResult(request);
            if (modelState != null && !modelState.IsValid)
                result.Errors = modelState.Where(m => m.Value.Errors.Count > 0).ToDictionary(m => m.Key, m => new { errors = m.Value.Errors.Select(e => e.ErrorMessage).ToArray() });
            return result;
        }

        public static DataSourceResult ToDataSourceResult(this IEnumerable enumerable, DataSourceRequest request)
        {
            IEnumerable<object> items = (enumerable ?? new object[0]).Cast<object>();
            foreach (var f in request.Filters) items = items.Where(x => Matches(x, f)).ToList();
            IOrderedEnumerable<object> sorted = null;
            foreach (var s in request.Sorts)
            {
                Func<object, object> key = x => Prop(x, s.Member);
                bool asc = s.SortDirection == ListSortDirection.Ascending;
                sorted = sorted == null ? (asc ? items.OrderBy(key) : items.OrderByDescending(key)) : (asc ? sorted.ThenBy(key) : sorted.ThenByDescending(key));
            }
            var list = (sorted ?? items).ToList();
            var page = list.AsEnumerable();
            if (request.PageSize > 0) page = page.Skip((Math.Max(request.Page, 1) - 1) * request.PageSize).Take(request.PageSize);
            return new DataSourceResult { Data = page.ToList(), Total = list.Count };
        }

        static object Prop(object x, string member)
        {
            foreach (var part in member.Split('.')) x = x?.GetType().GetProperty(part)?.GetValue(x);
            return x;
        }

        static bool Matches(object x, IFilterDescriptor f)
        {
            if (f is CompositeFilterDescriptor c)
                return c.LogicalOperator == FilterCompositionLogicalOperator.Or ? c.FilterDescriptors.Any(d => Matches(x, d)) : c.FilterDescriptors.All(d => Matches(x, d));
            var fd = (FilterDescriptor)f;
            var v = Prop(x, fd.Member);
            string a = Convert.ToString(v, CultureInfo.InvariantCulture) ?? "", b = Convert.ToString(fd.Value, CultureInfo.InvariantCulture) ?? "";
            int cmp = v is IComparable && fd.Value != null ? Compare(v, fd.Value) : string.Compare(a, b, StringComparison.OrdinalIgnoreCase);
            switch (fd.Operator)
            {
                case "eq": return cmp == 0;
                case "neq": return cmp != 0;
                case "lt": return cmp < 0;
                case "lte": return cmp <= 0;
                case "gt": return cmp > 0;
                case "gte": return cmp >= 0;
                case "startswith": return a.StartsWith(b, StringComparison.OrdinalIgnoreCase);
                case "endswith": return a.EndsWith(b, StringComparison.OrdinalIgnoreCase);
                case "contains": return a.IndexOf(b, StringComparison.OrdinalIgnoreCase) >= 0;
                case "doesnotcontain": return a.IndexOf(b, StringComparison.OrdinalIgnoreCase) < 0;
                case "isnull": return v == null;
                case "isnotnull": return v != null;
                case "isempty": return a == "";
                case "isnotempty": return a != "";
                default: return true;
            }
        }

        static int Compare(object v, object value)
        {
            try { return ((IComparable)v).CompareTo(v is string ? Convert.ToString(value, CultureInfo.InvariantCulture) : Convert.ChangeType(value, v.GetType(), CultureInfo.InvariantCulture)); }
            catch (Exception) { return string.Compare(Convert.ToString(v, CultureInfo.InvariantCulture), Convert.ToString(value, CultureInfo.InvariantCulture), StringComparison.OrdinalIgnoreCase); }
        }
    }
}
