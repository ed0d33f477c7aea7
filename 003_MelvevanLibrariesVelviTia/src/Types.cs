using System;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;

namespace Melvevan.Libraries.VelviTia
{
    /// <summary>
    /// Static helpers that turn loosely typed values, such as database fields and user text, into
    /// typed values. Null and DBNull.Value count as missing input throughout.
    /// </summary>
    class Types
    {
        //Converts a source object to an enum, or if not that to a change type operation
        private static object ExtendedChangeType(object inputValue, Type destinationType)
        {
            // Convert.ChangeType cannot produce an enum, so enums are built with Enum.ToObject
            // from their underlying numeric value. An enum's TypeCode is that of its underlying
            // type, so an int-based enum is parsed in the Int32 case and then turned into the enum
            // here.
            if (destinationType.IsEnum) return Enum.ToObject(destinationType, inputValue);
            else return Convert.ChangeType(inputValue, destinationType);
        }

        //Conversions that fall back to a default value
        public static bool SafeCBool(object inputVal, bool defaultVal = false)
        {
            bool b = defaultVal;
            // The call resolves to the object overload of TryParse, which accepts 1/0, yes/no and
            // y/n as well as true/false.
            if (!TryParse(inputVal, out b)) b = defaultVal;

            return b;
        }

        public static DateTime SafeCDate(object inputVal, DateTime defaultVal = default)
        {
            DateTime b = defaultVal;
            if (!TryParse(inputVal, out b)) b = defaultVal;

            return b;
        }

        public static double SafeCDbl(object inputVal, double defaultVal = 0.00d)
        {
            double b = defaultVal;

            if (!IsNothingOrNull(inputVal))
            {
                // A DateTime becomes an OLE Automation date: whole days since 30 December 1899
                // plus the time as a day fraction. For example, 1900-01-01 12:00 gives 2.5.
                if (inputVal.GetType() == typeof(DateTime)) //handle these manually
                {
                    b = ((DateTime)inputVal).ToOADate(); //return oleDate
                }
                else if (inputVal.GetType() == typeof(string))
                {
                    if (!double.TryParse((string)inputVal, out b)) b = defaultVal; // the .net safe way
                }
                else
                {
                    // Other inputs go through Convert.ChangeType. Values that are not
                    // IConvertible, or that do not fit, make this throw, and the exception is not
                    // caught here.
                    object temp = Convert.ChangeType(inputVal, typeof(double));
                    b = (double)temp;
                }
            }
            return b;
        }

        public static decimal SafeCDec(object inputVal, decimal defaultVal = 0)
        {
            decimal b = defaultVal;

            if (!IsNothingOrNull(inputVal))
            {
                if (inputVal.GetType() == typeof(DateTime)) //handle these manually
                {
                    // Same OLE Automation date as SafeCDbl, cast from double to decimal, so
                    // 1900-01-01 12:00 gives 2.5m.
                    b = (decimal)((DateTime)inputVal).ToOADate(); //return oleDate
                }
                else if (inputVal.GetType() == typeof(string))
                {
                    if (!decimal.TryParse((string)inputVal, out b)) b = defaultVal; //the .net safe way
                }
                else
                {
                    // Non-string, non-date input is converted with Convert.ChangeType. Any
                    // exception from it propagates to the caller.
                    object temp = Convert.ChangeType(inputVal, typeof(decimal));
                    b = (decimal)temp;
                }
            }
            return b;
        }

        public static int SafeCInt(object inputVal, int defaultVal = 0)
        {
            int b = defaultVal;
            if (!TryParse(inputVal, out b)) b = defaultVal;

            return b;
        }

        /// <summary>
        /// Strings are parsed in the target type itself, so range limits apply. "300" for byte
        /// fails and b keeps defaultVal. Non-string input is converted directly and can throw.
        /// </summary>
        public static T SafeCNumeric<T>(object inputVal, T defaultVal = default(T)) where T : IComparable
        {
            T b = defaultVal;

            if (!IsNothingOrNull(inputVal))
            {
                if (inputVal.GetType() == typeof(string))
                {
                    // Each case assigns b only when the parse succeeds. A failed parse leaves
                    // defaultVal in place.
                    switch (Type.GetTypeCode(typeof(T)))
                    {
                        case TypeCode.Byte:
                            if (Byte.TryParse((string)inputVal, out byte r1)) b = (T)Convert.ChangeType(r1, typeof(T));
                            break;
                        case TypeCode.Decimal:
                            if (decimal.TryParse((string)inputVal, out decimal r2)) b = (T)Convert.ChangeType(r2, typeof(T));
                            break;
                        case TypeCode.Double:
                            if (double.TryParse((string)inputVal, out double r3)) b = (T)Convert.ChangeType(r3, typeof(T));
                            break;
                        case TypeCode.Int16:
                            if (Int16.TryParse((string)inputVal, out short r4)) b = (T)Convert.ChangeType(r4, typeof(T));
                            break;
                        case TypeCode.Int32:
                            if (Int32.TryParse((string)inputVal, out int r5)) b = (T)Convert.ChangeType(r5, typeof(T));
                            break;
                        case TypeCode.Int64:
                            if (Int64.TryParse((string)inputVal, out long r6)) b = (T)Convert.ChangeType(r6, typeof(T));
                            break;
                        case TypeCode.Single:
                            if (Single.TryParse((string)inputVal, out float r7)) b = (T)Convert.ChangeType(r7, typeof(T));
                            break;
                        case TypeCode.UInt16:
                            if (UInt16.TryParse((string)inputVal, out ushort r8)) b = (T)Convert.ChangeType(r8, typeof(T));
                            break;
                        case TypeCode.UInt32:
                            if (UInt32.TryParse((string)inputVal, out uint r9)) b = (T)Convert.ChangeType(r9, typeof(T));
                            break;
                        case TypeCode.UInt64:
                            if (UInt64.TryParse((string)inputVal, out ulong r10)) b = (T)Convert.ChangeType(r10, typeof(T));
                            break;
                        default:
                            // Target types without their own case, such as sbyte, are parsed as
                            // decimal and then narrowed with Convert.ChangeType.
                            if (decimal.TryParse((string)inputVal, out decimal r0)) b = (T)Convert.ChangeType(r0, typeof(T));
                            break;
                    }
                }
                else //non-string numeric types can be handled a bit more easily
                {
                    // Convert.ChangeType follows its own rounding and overflow rules. Values that
                    // do not fit in T throw OverflowException.
                    b = (T)Convert.ChangeType(inputVal, typeof(T));
                }
            }
            return b;
        }

        public static string SafeCStr(object inputVal, string defaultVal = "", string format = "", int? requestedLength = null, bool blankIsNull = false)
        {
            string b = defaultVal;

            if (!IsNothingOrNull(inputVal))
            {
                // With blankIsNull, text that is empty or only whitespace after ToString() returns
                // defaultVal instead of the blank text.
                if (blankIsNull && (string.IsNullOrEmpty(inputVal.ToString().Trim()) || string.IsNullOrWhiteSpace(inputVal.ToString().Trim()))){
                    b = defaultVal;
                }else{
                    // The format is placed inside a composite format item. With en-US, format "N2"
                    // turns 1234.5 into "1,234.50". An empty format gives plain ToString() output.
                    b = string.Format("{0:" + format + "}", inputVal); //with a blank format string, you just get an .ToString() equivalent

                    // Strings at or over the requested length are cut to exactly that length, so
                    // length 3 turns "abcdef" into "abc".
                    if (requestedLength != null && b.Length >= requestedLength) b = b.Substring(0, (int)requestedLength); //Truncate if longer than requested length
                }
            }
            return b;
        }

        public static T SafeCType<T>(object inputVal, T defaultVal = default(T))//for example: string value = Types.SafeCType<string>(resultRow["ITEM_DESC"]);
        {
            T b = defaultVal;
            // The object overload of TryParse is called here, so null, DBNull and blank strings
            // follow its nullable rules.
            if (!TryParse(inputVal, out b)) b = defaultVal;

            return b;
        }

        public static bool TryParse<T>(object obj, out T result) 
        {
            // Uses the current culture for number and date parsing, so decimal and thousands
            // separators depend on the running thread.
            return TryParse(obj, CultureInfo.CurrentCulture, out result);
        }

        public static bool TryParse<T>(object obj, CultureInfo cultureInfo, out T result)
        {
            // conversion possibly successful flag
            bool successful = false;

            // is T nullable?
            bool nullable = false;

            // initialise result
            result = default(T);

            // Check for nullable and get underlying type
            Type t = Nullable.GetUnderlyingType(typeof(T));
            // For a Nullable<X>, the switch below works on X, so int? is parsed by the Int32 case.
            // The nullable flag only decides whether null or blank input counts as success.
            if (t != null)
            {
                nullable = true;
            }
            else
            {
                // get type from T directly
                t = typeof(T);
            }

            // is obj already a T?
            if (obj is T)
            {
                // yes - return
                successful = true;
                // This check runs before the null check. A boxed int matches int? here, so it is
                // returned directly without parsing.
                result = (T)obj;
            }
                // is obj null?
            else if (obj == null || Convert.IsDBNull(obj))
            {
                // yes - succeeds only for nullable types, result will be null
                successful = nullable;
                // Null and DBNull succeed only for nullable T, where the result is null. For any
                // other T this returns false with default(T).
                result = default(T);
            }
                // if we have a blank string we assume meant null
            else if (obj is string && (string.IsNullOrEmpty(obj.ToString().Trim()) || string.IsNullOrWhiteSpace(obj.ToString().Trim())))
            {
                // Empty and whitespace-only strings are handled like null, so " " gives null for
                // int? and a failure for int.
                successful = nullable;
                result = default(T);
            }
            else
            {
                // not T, not null - use switch to convert
                switch (Type.GetTypeCode(t))
                {
                    case TypeCode.Boolean:
                        bool boolResult;
                        if (TryParseBool(obj.ToString(), out boolResult))
                        {
                            successful = true;
                            // have to convert from bool to T using object
                            result = (T) ExtendedChangeType(boolResult, t);
                        }
                        break;
                    case TypeCode.Byte:
                        byte byteResult;
                        // NumberStyles.Any allows currency symbols, thousands separators,
                        // parentheses, exponents and a decimal point with zero fraction digits.
                        // With en-US, "1,234.00" parses as 1234 for an integer type, and "(5)"
                        // gives -5 for a signed type.
                        if (byte.TryParse(obj.ToString(), NumberStyles.Any, cultureInfo, out byteResult))
                        {
                            successful = true;
                            // have to convert from byte to T using object
                            result = (T)ExtendedChangeType(byteResult, t);
                        }
                        break;
                    // A char target always reports failure and leaves default(T).
                    case TypeCode.Char:
                        // no conversion from object to char
                        break;
                    case TypeCode.DateTime:
                        DateTime dateResult;
                        // Parsing goes through TryParseDate, which tries the given culture first
                        // and then falls back to current-culture parsing that treats the text as
                        // universal time.
                        if (TryParseDate(obj.ToString(), cultureInfo, out dateResult))
                        {
                            successful = true;
                            // have to convert from DateTime to T using object
                            result = (T)ExtendedChangeType(dateResult, t);
                        }
                        break;
                    case TypeCode.Decimal:
                        decimal decimalResult;
                        if (decimal.TryParse(obj.ToString(), NumberStyles.Any, cultureInfo, out decimalResult))
                        {
                            successful = true;
                            // have to convert from decimal to T using object
                            result = (T)ExtendedChangeType(decimalResult, t);
                        }
                        break;
                    case TypeCode.Double:
                        double doubleResult;

                        if (double.TryParse(obj.ToString(), NumberStyles.Any, cultureInfo, out doubleResult))
                        {
                            successful = true;
                            // have to convert from double to T using object
                            result = (T)ExtendedChangeType(doubleResult, t);
                        }
                        break;
                    case TypeCode.Int16:
                        short shortResult;
                        if (short.TryParse(obj.ToString(), NumberStyles.Any, cultureInfo, out shortResult))
                        {
                            successful = true;
                            // have to convert from short to T using object
                            result = (T)ExtendedChangeType(shortResult, t);
                        }
                        break;
                    case TypeCode.Int32:
                        int intResult;
                        if (int.TryParse(obj.ToString(), NumberStyles.Any, cultureInfo, out intResult))
                        {
                            successful = true;
                            // have to convert from int to T using object
                            result = (T)ExtendedChangeType(intResult, t);
                        }
                        break;
                    case TypeCode.Int64:
                        long longResult;
                        if (long.TryParse(obj.ToString(), NumberStyles.Any, cultureInfo, out longResult))
                        {
                            successful = true;
                            // have to convert from long to T using object
                            result = (T)ExtendedChangeType(longResult, t);
                        }
                        break;
                    // Structs and reference types without a specific TypeCode, such as Guid or
                    // TimeSpan, go to the TypeConverter below; exact T matches were taken above.
                    case TypeCode.Object:
                        goto default;
                    case TypeCode.SByte:
                        sbyte sbyteResult;
                        if (sbyte.TryParse(obj.ToString(), NumberStyles.Any, cultureInfo, out sbyteResult))
                        {
                            successful = true;
                            // have to convert from sbyte to T using object
                            result = (T) ExtendedChangeType(sbyteResult, t);
                        }
                        break;
                    case TypeCode.Single:
                        float singleResult;
                        if (float.TryParse(obj.ToString(), NumberStyles.Any, cultureInfo, out singleResult))
                        {
                            successful = true;
                            // have to convert from float to T using object
                            result = (T) ExtendedChangeType(singleResult, t);
                        }
                        break;
                    case TypeCode.String:
                        // every object can be converted to a string
                        successful = true;
                        // have to convert from string to T using object
                        result = (T)ExtendedChangeType(obj.ToString(), t);
                        break;

                    // Additional types
                    case TypeCode.UInt16:
                        ushort ushortResult;
                        if (ushort.TryParse(obj.ToString(), NumberStyles.Any, cultureInfo, out ushortResult))
                        {
                            successful = true;
                            // have to convert from ushort to T using object
                            result = (T)ExtendedChangeType(ushortResult, t);
                        }
                        break;
                    case TypeCode.UInt32:
                        uint uintResult;
                        if (uint.TryParse(obj.ToString(), NumberStyles.Any, cultureInfo, out uintResult))
                        {
                            successful = true;
                            // have to convert from uint to T using object
                            result = (T)ExtendedChangeType(uintResult, t);
                        }
                        break;
                    case TypeCode.UInt64:
                        ulong ulongResult;
                        if (ulong.TryParse(obj.ToString(), NumberStyles.Any, cultureInfo, out ulongResult))
                        {
                            successful = true;
                            // have to convert from ulong to T using object
                            result = (T)ExtendedChangeType(ulongResult, t);
                        }
                        break;

                    default:

                        // only at this point do we try for a specific T ... is it a type converter?
                        TypeConverter tc = TypeDescriptor.GetConverter(t);
                        // Only TypeCode.Object and types outside every case above reach the
                        // TypeConverter lookup. The converter is asked about the runtime type of obj.
                        if (tc.CanConvertFrom(obj.GetType()))
                        {
                            successful = true;
                            // have to pass the object not obj.ToString() (causes exceptions in ConvertFrom)
                            result = (T)tc.ConvertFrom(obj);
                        }
                        break;
                }
            }

            // indicate success or failure
            return successful;
        }

        public static void TryParse<T>(string value, out T result)
        {
            // Finds a public static Parse(string) on T, such as int.Parse or DateTime.Parse.
            // Exceptions thrown inside Parse reach the caller wrapped in
            // TargetInvocationException. Types without such a method yield default(T).
            MethodInfo carrot = typeof(T).GetMethod("Parse", new Type[] { typeof(string) });
            if (carrot != null) {
                result = (T)carrot.Invoke(null, new object[] { value });
            }else {
                result = default(T);
            }
        }

        public static object Parse<T>(string value)
        {
            // Every failure, including an unsupported type and bad input, is turned into a null
            // return. Callers cannot tell "no Parse method" apart from "text did not parse".
            try
            {
                // This will get you the Parse method of the type that was put into the generic method.
                MethodInfo parseMethod = typeof(T).GetMethod("Parse", new Type[] { typeof(string) });

                //Both value types (i.e., Int32, Int64, etc.) and the few common classes that support Parse() (i.e., DateTime, TimeSpan)
                //have a public Parse method, but not all Types support Parse().
                if(parseMethod == null) throw new NotSupportedException();

                return parseMethod.Invoke(null, new object[] { value });
            }
            catch (Exception)
            {
                return null;
            }
        }

        public static object Parse(Type asType, string value)
        {
            // Same as Parse<T>(string), with the target type given at run time. Any failure
            // returns null.
            try
            {
                // This will get you the Parse method of the type.
                MethodInfo parseMethod = asType.GetMethod("Parse", new Type[] { typeof(string) });

                //Both value types (i.e., Int32, Int64, etc.) and the few common classes that support Parse() (i.e., DateTime, TimeSpan)
                //have a public Parse method, but not all Types support Parse().
                if (parseMethod == null) throw new NotSupportedException();

                return parseMethod.Invoke(null, new object[] { value });
            }
            catch (Exception)
            {
                return null;
            }
        }

        // a user-defined bool parser
        public static bool TryParseBool(string value, out bool b)
        {
            // Boolean.TryParse accepts "true" and "false" case-insensitively, with surrounding
            // whitespace. The words below are only tried after it fails.
            if (Boolean.TryParse(value, out b)) return true;
            else
            {
                // Matching is on the lower-cased text without trimming, so " yes" is not
                // recognised while "YES" is. Anything not listed returns false.
                switch (value.ToLower())
                {
                    case "0":
                        b = false;
                        return true;
                    case "1":
                        b = true;
                        return true;
                    case "yes":
                        b = true;
                        return true;
                    case "y":
                        b = true;
                        return true;
                    case "no":
                        b = false;
                        return true;
                    case "n":
                        b = false;
                        return true;
                }
                return false;
            }
        }

        // a user-defined DateTime parser
        public static bool TryParseDate(string sData, out DateTime dt)
        {
            return TryParseDate(sData, CultureInfo.CurrentCulture, out dt);
        }

        // a user-defined DateTime parser
        public static bool TryParseDate(string sData, CultureInfo cultureInfo, out DateTime dt)
        {
            // The first attempt uses the caller's culture with no time-zone assumption. The second
            // uses the current culture and AssumeUniversal, so text without an offset is read as
            // UTC and returned converted to local time.
            if (DateTime.TryParse(sData, cultureInfo, DateTimeStyles.None, out dt))
                return true;
            else if (DateTime.TryParse(sData, null, DateTimeStyles.AssumeUniversal, out dt))
                return true;
            else
                return false;
        }

        public static T Parse<T>(object obj) {
            T result;
            // The success flag is discarded. Input that cannot be converted yields default(T), and
            // conversions that throw still propagate.
            TryParse(obj, CultureInfo.CurrentCulture, out result);
            return result;
        }

        public static T Parse<T>(object obj, CultureInfo cultureInfo) {
            T result;
            TryParse(obj, cultureInfo, out result);
            return result;
        }


        // Quick check if an object can become a type parameter. Culture should be considered
        public static bool IsType<T>(object obj)
        {
            T result;
            // Reports only whether the conversion would succeed. For non-nullable T, null and
            // blank input count as not convertible.
            return TryParse(obj, CultureInfo.CurrentCulture, out result);
        }

        public static bool IsType<T>(object obj, CultureInfo cultureInfo)
        {
            T result;
            return TryParse(obj, cultureInfo, out result);
        }

        public static bool IsNothingOrNull(object value)
        {
            // DBNull.Value from data readers is treated the same as a null reference.
            if (value == null || Convert.IsDBNull(value))
                return true;
            else
                return false;
        }


    }
}
