using System;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;

namespace Melvevan.Libraries.VelviTia.Extensions
{
    /// <summary>
    /// Extension methods of the C# callers: wildcard matching, column and path text, and the display
    /// forms of sizes, durations, ages and enum values.
    /// </summary>
    public static class TypeExtensions
    {
        /// <summary>
        /// Wildcard match of the whole string: * stands for any run of characters, ? for one
        /// character; every other character, # and [ included, stands for itself. Case sensitive.
        /// </summary>
        public static bool Like(this string value, string pattern)
        {
            if (value == null || pattern == null)
                return false;
            var regex = "^" + Regex.Escape(pattern).Replace(@"\*", ".*").Replace(@"\?", ".") + "$";
            return Regex.IsMatch(value, regex, RegexOptions.Singleline);
        }

        public static string EnsureEndsWith(this string value, string suffix)
        {
            value = value ?? "";
            return value.EndsWith(suffix) ? value : value + suffix;
        }

        /// <summary>
        /// Pads the text to a column of the given width; longer text is cut so that one space
        /// still separates it from the next column.
        /// </summary>
        public static string Columnize(this string value, int width)
        {
            value = value ?? "";
            return value.Length < width ? value.PadRight(width) : value.Substring(0, Math.Max(0, width - 1)) + " ";
        }

        /// <summary>
        /// A byte count in its largest unit, the number in the given format: 1536 gives "1.50 KB".
        /// </summary>
        public static string AsByteString(this long value, string format = "0.00") => General.ReduceBytes(value, format);

        public static string AsByteString(this long? value, string format = "0.00") => General.ReduceBytes(value, format);

        public static string AsByteString(this double value, string format = "0.00") => General.ReduceBytes(value, format);

        public static string AsByteString(this double? value, string format = "0.00") => General.ReduceBytes(value, format);

        /// <summary>
        /// A duration as a clock ("02:03:04", "1.02:03:04" with days) or, with units, from its
        /// largest non-zero unit ("01h 02m 03s"). Text in units ends with a space unless
        /// trimmed.
        /// </summary>
        public static string AsTimeString(this TimeSpan value, bool units = false, bool trailingSpace = false)
        {
            if (!units)
                return value.ToString(value.Days != 0 ? @"d\.hh\:mm\:ss" : @"hh\:mm\:ss");
            var text = General.ReduceTime(value);
            return trailingSpace ? text : text.TrimEnd();
        }

        public static string AsTimeString(this TimeSpan? value, bool units = false, bool trailingSpace = false)
        {
            return value.HasValue ? value.Value.AsTimeString(units, trailingSpace) : "N/A";
        }

        /// <summary>
        /// How long before now the date was, in at most maxParts units from the largest:
        /// "2 days, 3 hours ago". Less than a second gives "just now"; a date after now "in the future".
        /// </summary>
        public static string AsAgeString(this DateTime date, DateTime now, int maxParts)
        {
            var age = now - date;
            if (age < TimeSpan.Zero)
                return "in the future";

            var parts = new[]
            {
                (age.Days / 365, "year"), (age.Days % 365 / 30, "month"), (age.Days % 365 % 30, "day"),
                (age.Hours, "hour"), (age.Minutes, "minute"), (age.Seconds, "second")
            }
            .SkipWhile(p => p.Item1 == 0)
            .Take(Math.Max(1, maxParts))
            .Where(p => p.Item1 != 0)
            .Select(p => p.Item1 + " " + p.Item2 + (p.Item1 == 1 ? "" : "s"))
            .ToList();

            return parts.Count == 0 ? "just now" : string.Join(", ", parts) + " ago";
        }

        /// <summary>
        /// A duration rounded to its largest unit: "about 3 hours", "about 1 minute", "under a second".
        /// </summary>
        public static string ToApproxDuration(this TimeSpan value)
        {
            (double count, string unit) approx =
                value.TotalDays >= 1 ? (value.TotalDays, "day") :
                value.TotalHours >= 1 ? (value.TotalHours, "hour") :
                value.TotalMinutes >= 1 ? (value.TotalMinutes, "minute") :
                (value.TotalSeconds, "second");

            var count = (long)Math.Round(approx.count);
            if (count < 1)
                return "under a second";
            return "about " + count + " " + approx.unit + (count == 1 ? "" : "s");
        }

        /// <summary>
        /// The text of the value's [Description], or its name when it has none.
        /// </summary>
        public static string GetDescription(this Enum value)
        {
            var name = value.ToString();
            var field = value.GetType().GetField(name);
            var attr = field?.GetCustomAttribute<DescriptionAttribute>();
            return attr?.Description ?? name;
        }

        /// <summary>
        /// Sets the named public property from a value, converting text to the property's type.
        /// With ignoreErrors a property that does not exist or a value that does not convert is
        /// skipped; otherwise it throws.
        /// </summary>
        public static void SetProperty(this object target, string name, object value, bool ignoreErrors)
        {
            try
            {
                var prop = target.GetType().GetProperty(name, BindingFlags.Public | BindingFlags.Instance);
                if (prop == null || !prop.CanWrite)
                    throw new MissingMemberException(target.GetType().Name, name);

                var type = Nullable.GetUnderlyingType(prop.PropertyType) ?? prop.PropertyType;
                object converted = value;
                if (value is string text && type != typeof(string))
                    converted = text.Length == 0 && type != prop.PropertyType ? null : TypeDescriptor.GetConverter(type).ConvertFromInvariantString(text);
                else if (value != null && !type.IsInstanceOfType(value))
                    converted = Convert.ChangeType(value, type);

                prop.SetValue(target, converted);
            }
            catch (Exception) when (ignoreErrors)
            {
            }
        }
    }
}
