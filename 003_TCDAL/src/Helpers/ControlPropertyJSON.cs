/*
 * Describes the styling and validation properties of a control and converts them to and from a
 * stored JSON array of { type, value } pairs. GetTypeMap is the one table that gives each property
 * its category, expected value kind and allowed control kinds, and FromJson and Upsert copy those
 * definitions onto new or existing entries. FromJson parses stored JSON and looks each type up by
 * name, ignoring case. It passes each raw token to CoerceValue to convert it to the expected kind
 * and reports unknown names through its out list. Upsert sets one property in a list, and
 * ToStorageJson writes the list back in the same shape.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Linq;
using static TC.DAL.DataMGT.ReportingMGR;
using TC.DAL.DTO;

namespace TC.DAL.Helpers
{
    /// <summary>
    /// Coerces JSON by <see cref="JToken"/> type (not only <see cref="JToken.Value{T}"/>) so
    /// <c>256</c> stays an integer and Int properties are not silently dropped.
    /// </summary>
    public class ControlPropertyJSON
    {
        public enum PropertyCat
        {
            Validation = 0,
            Style = 1,
            Behaviour = 2
        }

        /// <summary>
        /// Selects which branch of CoerceValue converts a stored token.
        /// </summary>
        public enum PropertyType
        {
            Int = 0,
            Bool = 1,
            String = 2,
            Decimal = 3
        }

        /// <summary>
        /// Member names are the JSON type strings: ToStorageJson writes Name.ToString() and
        /// FromJson matches on the same names, so renaming a member changes the stored keys and
        /// stops older stored JSON from matching.
        /// </summary>
        public enum Types
        {
            minValue = 0,
            maxValue = 1,
            foreColour = 2,
            backColour = 3,
            labelLeft = 4,
            labelFontSize = 5,
            labelFontColour = 6,
            labelBold = 7,
            labelItalic = 8,
            labelUnderline = 9,
            controlWidth = 10,
            dateFormat = 11,
            timeFormat = 12,
            IsNewLine = 13
        }

        /// <summary>
        /// Expected value kind, copied from the type map; it decides how FromJson coerces the raw
        /// value.
        /// </summary>
        public PropertyType ValueTypeDef { get; set; }
        public PropertyCat PropertyCatDef { get; set; }
        public Types PropertyTypeDef { get; set; }
        /// <summary>
        /// Identifies the property; FromJson and Upsert match on it, and it is the only field
        /// besides Value that ToStorageJson writes.
        /// </summary>
        public Types Name { get; set; }

        /// <summary>Populated from JSON or from the value given when upserting.</summary>
        public object Value { get; set; }

        /// <summary>
        /// Control kinds the property applies to, copied by reference from the map entry; null on
        /// ten of the fourteen entries.
        /// </summary>
        public ControlKindType[] ControlTypesAllowed { get; set; }

        /// <summary>
        /// Builds a fresh array on every call, so callers may change the returned entries without
        /// affecting later lookups. A type with no entry here is reported as undefined by FromJson.
        /// </summary>
        public static ControlPropertyJSON[] GetTypeMap()
        {
            // One entry for each of the fourteen Types members, so ToDictionary in FromJson gets
            // unique keys and Upsert finds a definition for every named member. minValue and
            // maxValue expect Int, labelLeft and IsNewLine expect Bool, and the rest expect
            // String, including labelBold, labelItalic and labelUnderline.
            return new[]
            {
                new ControlPropertyJSON { Name = Types.minValue, PropertyCatDef = PropertyCat.Validation, ValueTypeDef = PropertyType.Int, ControlTypesAllowed = new[] { ControlKindType.Number } },
                new ControlPropertyJSON { Name = Types.maxValue, PropertyCatDef = PropertyCat.Validation, ValueTypeDef = PropertyType.Int, ControlTypesAllowed = new[] { ControlKindType.Number } },
                new ControlPropertyJSON { Name = Types.foreColour, PropertyCatDef = PropertyCat.Style, ValueTypeDef = PropertyType.String, ControlTypesAllowed = null },
                new ControlPropertyJSON { Name = Types.backColour, PropertyCatDef = PropertyCat.Style, ValueTypeDef = PropertyType.String, ControlTypesAllowed = null },
                new ControlPropertyJSON { Name = Types.labelLeft, PropertyCatDef = PropertyCat.Style, ValueTypeDef = PropertyType.Bool, ControlTypesAllowed = null },
                new ControlPropertyJSON { Name = Types.labelFontSize, PropertyCatDef = PropertyCat.Style, ValueTypeDef = PropertyType.String, ControlTypesAllowed = null },
                new ControlPropertyJSON { Name = Types.labelFontColour, PropertyCatDef = PropertyCat.Style, ValueTypeDef = PropertyType.String, ControlTypesAllowed = null },
                new ControlPropertyJSON { Name = Types.labelBold, PropertyCatDef = PropertyCat.Style, ValueTypeDef = PropertyType.String, ControlTypesAllowed = null },
                new ControlPropertyJSON { Name = Types.labelItalic, PropertyCatDef = PropertyCat.Style, ValueTypeDef = PropertyType.String, ControlTypesAllowed = null },
                new ControlPropertyJSON { Name = Types.labelUnderline, PropertyCatDef = PropertyCat.Style, ValueTypeDef = PropertyType.String, ControlTypesAllowed = null },
                new ControlPropertyJSON { Name = Types.controlWidth, PropertyCatDef = PropertyCat.Style, ValueTypeDef = PropertyType.String, ControlTypesAllowed = null },
                new ControlPropertyJSON { Name = Types.dateFormat, PropertyCatDef = PropertyCat.Style, ValueTypeDef = PropertyType.String, ControlTypesAllowed = new[] { ControlKindType.TextboxDate } },
                new ControlPropertyJSON { Name = Types.timeFormat, PropertyCatDef = PropertyCat.Style, ValueTypeDef = PropertyType.String, ControlTypesAllowed = new[] { ControlKindType.TextboxTime } },
                new ControlPropertyJSON { Name = Types.IsNewLine, PropertyCatDef = PropertyCat.Style, ValueTypeDef = PropertyType.Bool, ControlTypesAllowed = null }
            };
        }

        /// <summary>
        /// Reads value as a raw JToken so CoerceValue can branch on the token's JSON type instead
        /// of on a value already converted.
        /// </summary>
        private sealed class FlatItem
        {
            [JsonProperty("type")]
            public string Type { get; set; }

            [JsonProperty("value")]
            public JToken Value { get; set; }
        }

        /// <summary>
        /// Output counterpart of FlatItem; Value is an object, so the serializer writes it by its
        /// runtime type, e.g. the int 256 as 256 and a string as quoted text.
        /// </summary>
        private sealed class FlatItemOut
        {
            [JsonProperty("type")]
            public string Type { get; set; }

            [JsonProperty("value")]
            public object Value { get; set; }
        }

        /// <summary>Same shape as <see cref="FromJson"/> input: array of { type, value } (array order preserved).</summary>
        public static string ToStorageJson(List<ControlPropertyJSON> list)
        {
            // Null or empty input gives "[]", which FromJson reads back as an empty list.
            if (list == null || list.Count == 0) return "[]";
            List<FlatItemOut> flat = new List<FlatItemOut>();
            foreach (ControlPropertyJSON p in list)
            {
                // Null entries are dropped and do not appear in the stored array.
                if (p == null) continue;
                // Only name and value are written; category, value kind and control kinds come
                // back from the type map on read. Example: minValue with 256 becomes
                // {"type":"minValue","value":256}.
                flat.Add(new FlatItemOut { Type = p.Name.ToString(), Value = p.Value });
            }
            return JsonConvert.SerializeObject(flat);
        }

        /// <summary>
        /// Flat array [{ type, value }] with unknown types → <paramref name="undefinedTypes"/> (ignored).
        /// </summary>
        public static List<ControlPropertyJSON> FromJson(string json, out List<string> undefinedTypes)
        {
            // Assigned before any return, so callers get a list on every path.
            undefinedTypes = new List<string>();
            // Null, empty or whitespace input means no properties, not an error.
            if (string.IsNullOrWhiteSpace(json))
                return new List<ControlPropertyJSON>();

            List<FlatItem> items;
            try
            {
                // The JSON text null deserializes to null and becomes an empty list; malformed
                // JSON, or a top-level object instead of an array, throws and goes to the catch.
                items = JsonConvert.DeserializeObject<List<FlatItem>>(json) ?? new List<FlatItem>();
            }
            catch
            {
                // A parse failure is reported as one message in undefinedTypes instead of being
                // thrown, so callers must check that list to tell bad JSON from an empty array.
                undefinedTypes.Add("Invalid JSON (expected an array of { type, value })");
                return new List<ControlPropertyJSON>();
            }

            // Keys are enum names compared without case, so "MINVALUE" and "minvalue" both resolve
            // to Types.minValue.
            var byName = GetTypeMap().ToDictionary(d => d.Name.ToString(), d => d, StringComparer.OrdinalIgnoreCase);
            List<ControlPropertyJSON> result = new List<ControlPropertyJSON>();

            // Duplicates are not merged: two items with the same type give two entries, in array
            // order.
            foreach (var o in items)
            {
                // Null items and items with a blank type are skipped and reported under a fixed
                // placeholder.
                if (o == null || string.IsNullOrWhiteSpace(o.Type))
                {
                    undefinedTypes.Add("(missing type)");
                    continue;
                }
                if (!byName.TryGetValue(o.Type, out var def))
                {
                    undefinedTypes.Add(o.Type);
                    continue;
                }
                // Each match gets a new instance with the definition fields copied and the value
                // coerced; a value that fails coercion still gives an entry, with Value null.
                result.Add(new ControlPropertyJSON
                {
                    Name = def.Name,
                    PropertyCatDef = def.PropertyCatDef,
                    PropertyTypeDef = def.PropertyTypeDef,
                    ValueTypeDef = def.ValueTypeDef,
                    ControlTypesAllowed = def.ControlTypesAllowed,
                    Value = CoerceValue(def.ValueTypeDef, o.Value)
                });
            }

            return result;
        }

        /// <summary>
        /// Returns null instead of throwing when the token is JSON null, of the wrong kind or
        /// cannot be converted, so callers cannot tell these cases from an explicit null.
        /// </summary>
        private static object CoerceValue(PropertyType expected, JToken token)
        {
            if (token == null || token.Type == JTokenType.Null)
                return null;
            try
            {
                switch (expected)
                {
                    case PropertyType.Bool:
                        // Accepts a JSON boolean or any string bool.TryParse accepts, such as
                        // "True" in any case; a number such as 1 gives null.
                        if (token.Type == JTokenType.Boolean)
                            return token.Value<bool>();
                        if (token.Type == JTokenType.String && bool.TryParse(token.Value<string>(), out bool b))
                            return b;
                        return null;
                    case PropertyType.Int:
                        // 256 and "256" both give 256 and 2.5 gives null; an integer beyond int
                        // range throws in Value<int>, and the catch turns that into null.
                        if (token.Type == JTokenType.Integer)
                            return token.Value<int>();
                        if (token.Type == JTokenType.String && int.TryParse(token.Value<string>(), out var i))
                            return i;
                        return null;
                    case PropertyType.Decimal:
                        // Integer and float tokens both convert, so 3 gives 3m; strings go through
                        // decimal.TryParse with the current culture, so the decimal separator it
                        // accepts depends on the machine.
                        if (token.Type == JTokenType.Integer || token.Type == JTokenType.Float)
                            return token.Value<decimal>();
                        if (token.Type == JTokenType.String && decimal.TryParse(token.Value<string>(), out decimal d))
                            return d;
                        return null;
                    case PropertyType.String:
                        // Objects and arrays give null; a string token comes back unchanged, and
                        // other scalars use the token's text, so 12 becomes "12".
                        if (token.Type == JTokenType.Object || token.Type == JTokenType.Array)
                            return null;
                        return token.Type == JTokenType.String ? token.Value<string>() : token.ToString();
                    default:
                        return null;
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>Add or replace a property in a list (for SQL I/O). Defaults the type map entry when known.</summary>
        public static List<ControlPropertyJSON> Upsert(List<ControlPropertyJSON> list, Types type, object value)
        {
            // A null list is replaced with a new one, so callers must use the return value;
            // otherwise the given list is changed in place and returned.
            if (list == null) list = new List<ControlPropertyJSON>();
            // Every named Types member has a map entry, so def is null only for a value outside
            // the enum, such as a cast integer.
            var def = GetTypeMap().FirstOrDefault(d => d.Name == type);

            // Only the first matching entry is updated; later duplicates, which FromJson can
            // produce, keep their old values.
            var hit = list.FirstOrDefault(p => p.Name == type);
            if (hit == null)
            {
                // With no definition, the entry keeps default category and value kind and null
                // control kinds.
                if (def == null)
                    list.Add(new ControlPropertyJSON { Name = type, Value = value });
                else
                {
                    // Value is stored as given, without CoerceValue, so it keeps whatever runtime
                    // type the caller passed.
                    list.Add(new ControlPropertyJSON
                    {
                        Name = def.Name,
                        PropertyCatDef = def.PropertyCatDef,
                        PropertyTypeDef = def.PropertyTypeDef,
                        ValueTypeDef = def.ValueTypeDef,
                        ControlTypesAllowed = def.ControlTypesAllowed,
                        Value = value
                    });
                }
            }
            else
            {
                hit.Value = value;
                // Also refreshes the definition fields, so an entry built without them picks them
                // up on its next upsert.
                if (def != null)
                {
                    hit.PropertyCatDef = def.PropertyCatDef;
                    hit.PropertyTypeDef = def.PropertyTypeDef;
                    hit.ValueTypeDef = def.ValueTypeDef;
                    hit.ControlTypesAllowed = def.ControlTypesAllowed;
                }
            }

            return list;
        }
    }
}
