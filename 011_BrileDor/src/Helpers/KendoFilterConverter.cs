/*
 * Walks the grid's filter tree depth first and copies each leaf's member, operator and value into
 * a ColumnFilter, in the order the leaves are met. A null list gives an empty result, and no
 * group's and/or is carried over.
 */
using System.Collections.Generic;
using Kendo.Mvc;
using TC.DAL.DataMGT;

namespace BrileDor.Helpers
{
    /// <summary>Turns the grid's filters into the DAL's column filters (nested and/or groups are flattened).</summary>
    public static class KendoFilterConverter
    {
        public static List<ColumnFilter> ToColumnFilters(IEnumerable<IFilterDescriptor> filters)
        {
            var result = new List<ColumnFilter>();
            foreach (var f in filters ?? new IFilterDescriptor[0])
            {
                if (f is CompositeFilterDescriptor c) result.AddRange(ToColumnFilters(c.FilterDescriptors));
                else if (f is FilterDescriptor d) result.Add(new ColumnFilter { Field = d.Member, Operator = d.Operator, Value = d.Value });
            }
            return result;
        }
    }
}
