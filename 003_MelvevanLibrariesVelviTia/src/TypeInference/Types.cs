using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace Melvevan.Libraries.VelviTia.TypeInference;

/// <summary>
/// Lenient conversion helpers that return a default instead of throwing for null or unparseable
/// input.
/// </summary>
public static class Types
{
    /// <summary>
    /// Tries to safely convert an object to a boolean.
    /// </summary>
    /// <param name="inputVal">The input value to convert.</param>
    /// <param name="defaultVal">The default value to use if the input value cannot be converted.</param>
    /// <returns>The converted boolean value, or the default value if the conversion fails.</returns>
    public static bool SafeCBool(object inputVal, bool defaultVal = false)
    {
        bool outBool = defaultVal;
        // When TryParse fails, outBool is reset to defaultVal; null input gives defaultVal.
        TypeInference.TypeInferer.TryParse(inputVal, out outBool, defaultVal);
        return outBool;
    }
    /// <summary>
    /// Tries to convert the input value to a DateTime object. If the conversion fails, returns the default value.
    /// </summary>
    /// <param name="inputVal">The input value to convert.</param>
    /// <param name="defaultVal">The default value to return if the conversion fails.</param>
    /// <returns>The converted DateTime object, or the default value if the conversion fails.</returns>
    public static DateTime SafeCDate(object inputVal, DateTime defaultVal = default)
    {
		DateTime outDate = defaultVal;
        TypeInference.TypeInferer.TryParse(inputVal, out outDate, defaultVal);
        return outDate;
    }

    public static double SafeCDbl(object inputVal, double defaultVal = 0)
    {

		double outDouble = defaultVal;

        // Both null and DBNull return the default value.
        if(!inputVal.IsAnyNull())
        {
            // A DateTime is turned into its OLE Automation serial number, so midnight on
            // 1899-12-30 becomes 0.
            if(inputVal.GetType() == typeof(DateTime))
                outDouble = ((DateTime)inputVal).ToOADate();

            else if(inputVal.GetType() == typeof(string))
            {
                if(!double.TryParse((string)inputVal, out outDouble)) outDouble = defaultVal;
            }

            else
                outDouble = (double)Convert.ChangeType(inputVal, typeof(double));

        }

        return outDouble;
    }
    public static decimal SafeCDec(object inputVal, decimal defaultVal = 0)
    {

		decimal outDecimal = defaultVal;

        if(!inputVal.IsAnyNull())
        {
            if(inputVal.GetType() == typeof(DateTime))
                outDecimal = (decimal)((DateTime)inputVal).ToOADate();

            else if(inputVal.GetType() == typeof(string))
            {
                if(!decimal.TryParse((string)inputVal, out outDecimal)) outDecimal = defaultVal;
            }

            else
                outDecimal = (decimal)Convert.ChangeType(inputVal, typeof(decimal));
        }

        return outDecimal;
    }
    /// <summary>
    /// Tries to safely convert an object to an integer. If the conversion fails, it returns the default value specified or 0 if  not.
    /// </summary>
    /// <param name="inputVal">The input value to convert.</param>
    /// <param name="defaultVal">The default value to return if the conversion fails. Default is 0.</param>
    /// <returns>The converted integer value or the default value if the conversion fails.</returns>
    public static int SafeCInt(object inputVal, int defaultVal = 0)
    {
        int outInt = defaultVal;
        TypeInference.TypeInferer.TryParse(inputVal, out outInt, defaultVal);
        return outInt;
    }

    /// <summary>
    /// Converts an input value to a string with a safe fallback for null or empty values.
    /// </summary>
    /// <param name="inputVal">The input value to convert to a string.</param>
    /// <param name="defaultVal">The default value to return if the input value is null or empty. Default is an empty string.</param>
    /// <param name="format">An optional format string to apply to the input value.</param>
    /// <param name="requestedLength">The maximum length of the resulting string.</param>
    /// <returns>A string representation of the input value, or the default value if the input value is null or empty.</returns>
    public static string SafeCStr(object inputVal, string defaultVal = "", string format = "", int? requestedLength = null, bool blankIsNull = false)
    {
        string outString = defaultVal;
        if (!inputVal.IsAnyNull())
        {
            // With blankIsNull set, whitespace-only input returns the default instead of the blank
            // text.
            if(blankIsNull && (string.IsNullOrEmpty(inputVal.ToString().Trim()) || string.IsNullOrWhiteSpace(inputVal.ToString().Trim())))
            {
                outString = defaultVal;
            }
            else
            {
                // The format is put into a composite format item; an empty format gives the plain
                // ToString result.
                outString = String.Format("{0:" + format + "}", inputVal);
                // The string is cut to at most requestedLength characters; a negative length
                // throws in Substring.
                if (requestedLength != null && outString.Length >= requestedLength)
                    outString = outString.Substring(0, (int)requestedLength);
            }
        }
        return outString;
    }

    /// <summary>
    /// Parses the input value as the specified type safely.
    /// </summary>
    /// <typeparam name="T">The type to parse the input value as.</typeparam>
    /// <param name="inputVal">The input value to be parsed.</param>
    /// <param name="defaultVal">The default value to use if the parsing fails.</param>
    /// <returns>The parsed value as type T.</returns>
    public static T SafeCType<T>(object inputVal, T defaultVal = default(T))
    {
        T outputVar = defaultVal;
        TypeInference.TypeInferer.TryParse<T>(inputVal, out outputVar, defaultVal);
        return outputVar;
    }
    /// <summary>
    /// Determines whether a given value can be converted to a specified type using the standard TypeConverter.
    /// </summary>
    /// <param name="value">The value to be checked for convertibility.</param>
    /// <param name="type">The target type to which the value will be attempted to be converted.</param>
    /// <returns>True if the value can be converted to the specified type; otherwise, false.</returns>
    public static bool CanConvert(object value, Type type)
    {
        // IsValid works from the type's TypeConverter, so the answer depends on that converter
        // rather than on TryParse.
        return System.ComponentModel.TypeDescriptor.GetConverter(type).IsValid(value);
    }

    public static bool IsNumeric(object value)
    {
        if(value.IsAnyNull())
            return false;

        // The current culture is used, so the result for "1,5" depends on the culture.
        return float.TryParse(value.ToString(), out _);
    }

    public static bool IsDate(object value)
    {
        if(value.IsAnyNull())
            return false;

        return DateTime.TryParse(value.ToString(), out _);
    }

    public static T SafeCNumeric<T>(object inputVal, T defaultVal = default(T)) where T : System.IComparable
    {

        T outType = defaultVal;


        if (!inputVal.IsAnyNull())
        {

            // Only strings are parsed. Other inputs use ChangeType, which can throw on bad input
            // or overflow.
            if (inputVal.GetType() == typeof(string))
            {
                TypeCode tCode = Type.GetTypeCode(typeof(T));


                switch (tCode)
                {
                    case TypeCode.Byte:
                        byte outByte;
                        if (byte.TryParse((string)inputVal, out outByte))
                            outType = (T)Convert.ChangeType(outByte, typeof(T));
                        break;
                    case TypeCode.Decimal:
                        if (decimal.TryParse((string)inputVal, out decimal outDecimal))
                            outType = (T)Convert.ChangeType(outDecimal, typeof(T));
                        break;
                    case TypeCode.Double:
                        if (double.TryParse((string)inputVal, out double outDouble))
                            outType = (T)Convert.ChangeType(outDouble, typeof(T));
                        break;
                    case TypeCode.Int16:
                        if (Int16.TryParse((string)inputVal, out short outShort))
                            outType = (T)Convert.ChangeType(outShort, typeof(T));
                        break;
                    case TypeCode.Int32:
                        if (Int32.TryParse((string)inputVal, out int outInt))
                            outType = (T)Convert.ChangeType(outInt, typeof(T));
                        break;
                    case TypeCode.Int64:
                        if (Int64.TryParse((string)inputVal, out long outLong))
                            outType = (T)Convert.ChangeType(outLong, typeof(T));
                        break;
                    case TypeCode.Single:
                        if (float.TryParse((string)inputVal, out float outFloat))
                            outType = (T)Convert.ChangeType(outFloat, typeof(T));
                        break;
                    case TypeCode.UInt16:
                        if (ushort.TryParse((string)inputVal, out ushort outUShort))
                            outType = (T)Convert.ChangeType(outUShort, typeof(T));
                        break;
                    case TypeCode.UInt32:
                        if (uint.TryParse((string)inputVal, out uint outUInt))
                            outType = (T)Convert.ChangeType(outUInt, typeof(T));
                        break;
                    case TypeCode.UInt64:
                        if (ulong.TryParse((string)inputVal, out ulong outULong))
                            outType = (T)Convert.ChangeType(outULong, typeof(T));
                        break;
                    // Non-numeric T such as bool or DateTime goes through decimal and then
                    // ChangeType, which can throw.
                    default:
                        if (decimal.TryParse((string)inputVal, out decimal outDefDecimal))
                            outType = (T)Convert.ChangeType(outDefDecimal, typeof(T));
                        break;
                }
            }
            else
                outType = (T)Convert.ChangeType(inputVal, typeof(T));
        }

        return outType;

    }
	//convenience functions
	public static bool IsAnyNull(this Object value) => value == null || Convert.IsDBNull(value);
	//fields
	static HashSet<Type> _numericTypes = new HashSet<Type>
	{
		 typeof(Byte),
		 typeof(SByte),
		 typeof(UInt16),
		 typeof(UInt32),
		 typeof(UInt64),
		 typeof(Int16),
		 typeof(Int32),
		 typeof(Int64),
		 typeof(Decimal),
		 typeof(Double),
		 typeof(Single),
	};
	static HashSet<Type> _floatTypes = new HashSet<Type>
	{
		 typeof(Decimal),
		 typeof(Double),
		 typeof(Single),
	};
	static HashSet<Type> _integerTypes = new HashSet<Type>
	{
		 typeof(Byte),
		 typeof(SByte),
		 typeof(UInt16),
		 typeof(UInt32),
		 typeof(UInt64),
		 typeof(Int16),
		 typeof(Int32),
		 typeof(Int64),
	};
	/// <summary>
	/// <example>Types.IsNumericType(sourceObj.GetType())</example>
	/// <example>(OR)</example>
	/// <example>sourceObj.GetType().IsNumericType()</example>
	/// </summary>
	/// <param name="type"></param>
	/// <returns></returns>
	public static bool IsNumericType(this Type type) => _numericTypes.Contains(type) || _numericTypes.Contains(Nullable.GetUnderlyingType(type));
	/// <summary>
	/// Null throws here rather than returning false.
	/// </summary>
	public static bool IsNumericType(Object o) => IsNumericType(o.GetType());
	///<summary>
	/// <example>Types.IsFloatingType(sourceObj.GetType())</example>
	/// <example>(OR)</example>
	/// <example>Types.IsFloatingType(sourceObj)</example>
	/// </summary>
	public static bool IsFloatingType(Type type) => _floatTypes.Contains(type) || _floatTypes.Contains(Nullable.GetUnderlyingType(type));
	public static bool IsFloatingType(Object o) => IsFloatingType(o.GetType());
	///<summary>
	/// <example>Types.IsIntegerType(sourceObj.GetType())</example>
	/// <example>(OR)</example>
	/// <example>Types.IsIntegerType(sourceObj)</example>
	/// </summary>
	public static bool IsIntegerType(Type type) => _integerTypes.Contains(type) || _integerTypes.Contains(Nullable.GetUnderlyingType(type));
	public static bool IsIntegerType(Object o) => IsIntegerType(o.GetType());
}
