// Stand-in for the X9 viewer's object model (x9View): a selection rule on one record field's value.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace x9View
{
    public class Rule
    {
        string recordType;
        int field;
        string op;
        string value;

        /// <summary>
        /// Reads "record type.field name operator value", for example "25.item amount>=100000" or
        /// "26.payee name=acme"; the field name is one of the layout's, in any case. The operators are
        /// =, &lt;&gt;, !=, &lt;, &gt;, &lt;= and &gt;=.
        /// </summary>
        public bool ParseRule(string text)
        {
            Match m = Regex.Match(text ?? "", @"^\s*(\d\d)\.([^<>=!]+?)\s*(<=|>=|<>|!=|=|<|>)\s*(.*?)\s*$");
            Field[] layout = m.Success ? Layouts.For(m.Groups[1].Value) : null;
            int index = layout == null ? -1 : Array.FindIndex(layout, f => string.Equals(f.Name, m.Groups[2].Value.Trim(), StringComparison.OrdinalIgnoreCase));
            if (index < 0)
                return false;
            recordType = m.Groups[1].Value;
            field = index;
            op = m.Groups[3].Value;
            value = m.Groups[4].Value;
            return true;
        }

        /// <summary>True when a record of the rule's type among components has a field value that meets the rule; numbers compare as numbers, other text without regard to case.</summary>
        public bool IsMatch(IEnumerable<BaseRecord> components)
        {
            return components.Any(r => r.Type == recordType && Meets(r.Field(field).Trim()));
        }

        bool Meets(string text)
        {
            int c = long.TryParse(text, out long a) && long.TryParse(value, out long b) ? a.CompareTo(b) : string.Compare(text, value, StringComparison.OrdinalIgnoreCase);
            switch (op)
            {
                case "=": return c == 0;
                case "<": return c < 0;
                case ">": return c > 0;
                case "<=": return c <= 0;
                case ">=": return c >= 0;
                default: return c != 0;
            }
        }
    }
}
