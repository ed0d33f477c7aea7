using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Linq;
using Melvevan.Libraries.VelviTia.ApplicationFeedback;

namespace Melvevan.Libraries.VelviTia.TypeInference;

/// <summary>
/// Turns untyped rows into a typed DataTable: first a column type is inferred from sample values,
/// then every row is converted to that type.
/// </summary>
public class TypeInferer
{
    /// <summary>
    /// Culture used as the second parse attempt for dates, after the caller's culture.
    /// </summary>
    private static CultureInfo _enUS_culture = CultureInfo.CreateSpecificCulture("en-US");
    /// <summary>
    /// Built once on first use of TryParseDate from the patterns of every installed culture, then
    /// reused for all later calls.
    /// </summary>
    private static string[] _datePatterns;
    private static IEnumerable<DataRow> AsEnumerable(DataTable table)
    {
        // Reads rows lazily by index, so the table must not change while the returned sequence is
        // being enumerated.
        for (var index = 0; index < table.Rows.Count; index++)
        {
            yield return table.Rows[index];
        }
    }

    /// <summary>
    /// Infer best datatype of a columns values
    /// </summary>
    /// <param name="dataTable">The base datatable</param>
    /// <param name="typeInferenceSamples">Maximum rows to analyze. Defaults to All rows</param>
    /// <param name="getMaxStringLength">Perform secondary analysis to determine the longest string in the backing set. If False we set MaxLength to -1</param>
    /// <param name="progress">Progress reporter</param>
    /// <exception cref="Exception"></exception>
    public static DataTable InferDataTypes(DataTable dataTable, int? typeInferenceSamples, bool getMaxStringLength, IProgress<GenericProgressArgs> progress)
    {
        var headers = new List<string>();
        foreach (DataColumn dataColumn in dataTable.Columns)
        {
            headers.Add(dataColumn.ColumnName);
        }

        //Efficiently grab data into container
        var data = AsEnumerable(dataTable).Select(x => x.ItemArray);

        // Column order in the new table matches the order of the source columns, because headers
        // and row values are indexed by position.
        var newDataTable = InferDataTypes(headers, data, typeInferenceSamples, getMaxStringLength, progress);
        var pkeys = new List<DataColumn>();
        foreach (DataColumn dataColumn in dataTable.PrimaryKey)
        {
            // Primary key columns are found again by name in the new table; a source key column
            // with no matching name would add a null entry.
            pkeys.Add(newDataTable.Columns[dataColumn.ColumnName]);
        }

        newDataTable.PrimaryKey = pkeys.ToArray();
        return newDataTable;
    }

    /// <summary>
    /// Infer best datatype of a columns values
    /// </summary>
    /// <param name="headers"></param>
    /// <param name="data">Data to put inferance on. Note this should not be a stream otherwise we will double iterate</param>
    /// <param name="typeInferenceSamples">Maximum rows to analyze. Defaults to All rows</param>
    /// <param name="getMaxStringLength">Perform secondary analysis to determine the longest string in the backing set. If False we set MaxLength to -1</param>
    /// <param name="progress">Progress reporter</param>
    /// <exception cref="Exception"></exception>
    public static DataTable InferDataTypes(IEnumerable<string> headers, IEnumerable<object[]> data, int? typeInferenceSamples, bool getMaxStringLength, IProgress<GenericProgressArgs> progress)
    {
        var dataTable = new DataTable();
        string str;
        try
        {
            var args = new GenericProgressArgs();
            // A null or zero sample count means every row is analysed; int.MaxValue acts as "take
            // all".
            var analysisRows = typeInferenceSamples.GetValueOrDefault() == 0 ? int.MaxValue : typeInferenceSamples.GetValueOrDefault();
            // This is lazy, so each column's inference re-enumerates data from the start; with 10
            // columns the first rows are read 10 times, which is why data must be re-enumerable.
            var microDataset = data.Take(analysisRows);
            // Count and ElementAt are re-evaluated on each pass, so headers should be a
            // materialised collection and must hold no more entries than each row has values.
            for (int i = 0; i < headers.Count(); i++)
            {
                var col = dataTable.Columns.Add(headers.ElementAt(i));
                args.Message = $"Infering Type for {col.ColumnName}";
                progress.Report(args);
                // The inferred type is set before any row is added; DataType cannot be changed
                // once the column holds data.
                col.DataType = InferBestType(microDataset, i, getMaxStringLength, out var tempMaxStrLength);
                // One extra character is allowed on top of the longest sampled string, so a
                // longest sample of 12 gives MaxLength 13. Values longer than any sampled value
                // can still fail MaxLength when they are added.
                if (getMaxStringLength && col.DataType == typeof(string)) col.MaxLength = tempMaxStrLength + 1;
            }

            var dataEnum = data.GetEnumerator();
            long rows = 0;
            while (dataEnum.MoveNext())
            {
                DataRow row = dataTable.NewRow();
                // Every row needs at least as many values as there are columns, or the index
                // throws.
                for (int i = 0; i <= dataTable.Columns.Count - 1; i++)
                {
                    var desiredType = dataTable.Columns[i].DataType;
                    // Null, DBNull and empty values all become the empty string here and are
                    // stored as DBNull.
                    str = Types.SafeCStr(dataEnum.Current[i]);
                    if (string.IsNullOrEmpty(str))
                        row[i] = DBNull.Value;
                    else if (desiredType == typeof(int))
                    {
                        // If the parse fails the cell is left unset, so the row keeps the column's
                        // default value. This can happen for rows outside the sample.
                        if (TryParse(str, out int integer))
                            row[i] = integer;
                    }
                    else if (desiredType == typeof(double))
                    {
                        if (TryParse(str, out double dbl))
                            row[i] = dbl;
                    }
                    else if (desiredType == typeof(DateTime))
                    {
                        if (TryParseDate(str, out var date))
                            row[i] = date;
                    }
                    else if (desiredType == typeof(bool))
                    {
                        // Bool-typed columns are parsed with the same rules used during
                        // inference.
                        if (TryParse(str, out bool flag))
                            row[i] = flag;
                    }
                    else
                        row[i] = str;
                }

                // One progress report is sent per imported row; WorkCompleted holds the running
                // row count.
                rows += 1;
                args.Message = $"Importing Row {rows}";
                args.WorkCompleted = rows;
                progress.Report(args);
                // The row is added only after every cell is filled, so a failed conversion when it
                // is added leaves no partial row behind.
                dataTable.Rows.Add(row);
            }
        }
        catch (Exception)
        {
            // Rethrowing keeps the original stack trace; the partly filled table is discarded.
            throw;
        }

        return dataTable;
    }
    /// <summary>
    /// Counts, for each numeric and simple type, how many non-empty inputs would parse as that
    /// type. Buckets are not exclusive, so "5" counts toward Byte, Int16, Int32, Double and others
    /// at the same time.
    /// </summary>
    public static Dictionary<TypeCode, int> GenerateTypeHistorgram(IEnumerable<string> inputStrings, out int nonNullRows)
    {
        nonNullRows = 0;
        var typeCounter = new Dictionary<TypeCode, int>();

        //Initialize our bucket
        typeCounter.Add(TypeCode.Boolean, 0);
        typeCounter.Add(TypeCode.Byte, 0);
        typeCounter.Add(TypeCode.Char, 0);
        typeCounter.Add(TypeCode.Decimal, 0);
        typeCounter.Add(TypeCode.Double, 0);
        typeCounter.Add(TypeCode.Int16, 0);
        typeCounter.Add(TypeCode.Int32, 0);
        typeCounter.Add(TypeCode.Int64, 0);
        typeCounter.Add(TypeCode.Object, 0);
        typeCounter.Add(TypeCode.SByte, 0);
        typeCounter.Add(TypeCode.Single, 0);
        typeCounter.Add(TypeCode.String, 0);
        typeCounter.Add(TypeCode.UInt16, 0);
        typeCounter.Add(TypeCode.UInt32, 0);
        typeCounter.Add(TypeCode.UInt64, 0);

        // Empty strings are skipped and left out of nonNullRows, so nonNullRows can be smaller
        // than the number of inputs.
        foreach (string inputString in inputStrings)
        {
            if (string.IsNullOrEmpty(inputString))
                continue;

            nonNullRows++;

            // Parsing uses the current culture, so separators and the list of accepted date
            // formats depend on the thread culture.
            if (IsType<bool>(inputString))
                typeCounter[TypeCode.Boolean]++;
            if (IsType<byte>(inputString))
                typeCounter[TypeCode.Byte]++;
            if (IsType<char>(inputString))
                typeCounter[TypeCode.Char]++;
            if (IsType<decimal>(inputString))
                typeCounter[TypeCode.Decimal]++;
            if (IsType<double>(inputString))
                typeCounter[TypeCode.Double]++;
            if (IsType<short>(inputString))
                typeCounter[TypeCode.Int16]++;
            {
                if (IsType<int>(inputString))
                    typeCounter[TypeCode.Int32]++;
                if (IsType<long>(inputString))
                    typeCounter[TypeCode.Int64]++;
                if (IsType<sbyte>(inputString))
                    typeCounter[TypeCode.SByte]++;
                if (IsType<float>(inputString))
                    typeCounter[TypeCode.Single]++;
                // String parsing never fails for non-empty text, so this bucket always equals
                // nonNullRows.
                if (IsType<string>(inputString))
                    typeCounter[TypeCode.String]++;
                if (IsType<ushort>(inputString))
                    typeCounter[TypeCode.UInt16]++;
                if (IsType<uint>(inputString))
                    typeCounter[TypeCode.UInt32]++;
                if (IsType<ulong>(inputString))
                    typeCounter[TypeCode.UInt64]++;
            }
        }
        return typeCounter;
    }

    /// <summary>
    /// Infers a type from a single value. String length is never measured, so maxLength is always
    /// 0.
    /// </summary>
    public static Type InferBestType(string inputString, out int maxLength)
    {
        var data = new List<object[]> { new object[] { inputString } };
        return InferBestType(data, 0, false, out maxLength);
    }
    /// <summary>
    /// Inference is strict: each value is tested as int, then double, then date, then bool, and the
    /// first type that parses wins. The column gets a narrow type only when every non-empty value
    /// agrees.
    /// </summary>
    private static Type InferBestType(IEnumerable<object[]> data, int columnIndex, bool getMaxStringLength, out int maxStringLength)
    {
        var totalStringValues = 0;
        var bestType = typeof(object);
        var bools = 0;
        var ints = 0;
        var dbls = 0;
        var dates = 0;
        var strings = 0;
        maxStringLength = 0;

        var microDataset = data.GetEnumerator();
        while (microDataset.MoveNext())
        {
            // A null cell is treated like an empty one and skipped.
            var inputString = microDataset.Current[columnIndex]?.ToString();
            if (string.IsNullOrEmpty(inputString))
                continue;

            //Keep track of the total number of this column's contents that are not empty
            totalStringValues++;
            if (getMaxStringLength)
                maxStringLength = Math.Max(maxStringLength, inputString.Length);

            // The int check uses the current culture and accepts thousands separators, so "1,000"
            // counts as an int; the import parses it with the same rules.
            if (TryParse(inputString, out int _))
            {
                ints++;
            }
            else if (TryParse(inputString, out double _))
            {
                dbls++;
            }
            else if (TryParse(inputString, out DateTime _))
            {
                dates++;
            }
            else if (TryParse(inputString, out bool _))
            {
                bools++;
            }
            else
            {
                strings++;
                // One string value is enough to make the column a string. Without length
                // measuring, the scan stops early.
                if (!getMaxStringLength)
                    break;
            }
        }
        // A column that is all empty becomes string.
        if (strings > 0 || totalStringValues == 0)
            bestType = typeof(string);
        else if (ints == totalStringValues)
            bestType = typeof(int);
        else if (dates == totalStringValues)
            bestType = typeof(DateTime);
        else if (dbls == totalStringValues)
            bestType = typeof(double);
        else if (bools == totalStringValues)
            bestType = typeof(bool);
        else if (ints != 0 && dates == 0 && dbls != 0)
            bestType = typeof(double);
        else
            bestType = typeof(string);
        return bestType;
    }

    /// <summary>
    /// Parses a nullable boolean into a bool value
    /// </summary>
    /// <param name="data">Input value to be converted</param>
    /// <param name="b">Output Boolean value converted from data</param>
    /// <returns>True if value is a valid boolean values</returns>
    public static bool TryParseBool(object data, out bool b)
    {
        // Null is treated as an empty string, which the standard parse rejects and no case below
        // matches, so null returns false.
        var boolStr = data == null ? "" : data.ToString();
        // bool.TryParse is tried first and accepts "true"/"false" in any case, with surrounding
        // whitespace allowed.
        if (bool.TryParse(boolStr, out b)) return true;

        // The fallback words are matched in lowercase, so "YES" and "N" are accepted, but
        // surrounding whitespace is not trimmed here.
        switch (boolStr.ToLower())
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
            case "no":
                b = false;
                return true;
            case "y":
                b = true;
                return true;
            case "n":
                b = false;
                return true;
            default:
                return false;
        }
    }

    /// <summary>
    /// Parses a nullable datetime value into a datetime using current culture
    /// </summary>
    /// <param name="data">Input value to be converted</param>
    /// <param name="dt">Out Datetime value</param>
    /// <returns></returns>
    public static bool TryParseDate(object data, out DateTime dt)
    {
        return TryParseDate(data, CultureInfo.CurrentCulture, out dt);
    }
    public static bool TryParseDate(object data, CultureInfo cultureInfo, out DateTime dt)
    {
        var dtString = data == null ? "" : data.ToString();
        // Building the list is not synchronised, so concurrent first calls may each build it; the
        // result is the same either way.
        if (_datePatterns == null || _datePatterns.Length == 0)
        {
            var allDatePatterns = new HashSet<string>();
            foreach (var ci in CultureInfo.GetCultures(CultureTypes.AllCultures))
            {
                allDatePatterns.UnionWith(ci.DateTimeFormat.GetAllDateTimePatterns());
            }
            _datePatterns = allDatePatterns.ToArray();
        }

        //Try Culture Info First
        if (DateTime.TryParse(dtString, cultureInfo.DateTimeFormat, DateTimeStyles.None, out var dtOut))
        {
            dt = dtOut;
            return true;
        }

        //Try with enUS culture
        if(DateTime.TryParse(dtString, _enUS_culture.DateTimeFormat, DateTimeStyles.None, out dtOut))
        {
            dt = dtOut;
            return true;
        }

        //Try every known culture pattern
        if (DateTime.TryParseExact(dtString, _datePatterns, cultureInfo.DateTimeFormat, DateTimeStyles.None, out dtOut))
        {
            dt = dtOut;
            return true;
        }

        //Might be a serial number date thereby convert our string to float and check OA
        if (TryParse(data, out float serialDate) && serialDate > -657435f && serialDate < 2958466f)
        {
            // The float holds only about 7 significant digits, so the time-of-day fraction of a
            // large serial is rounded.
            dt= DateTime.FromOADate(serialDate);
            return true;
        }

        dt = default;
        return false;
    }

    /// <summary>
    /// A convenience function to allow non-well-formed conversions using a set input
    /// </summary>
    /// <param name="obj">Source object</param>
    /// <param name="defaultValue">defaultValue to be returned if the parse was not successfull, else default(T)</param>
    /// <typeparam name="T">Type of source object</typeparam>
    /// <returns>boolean indicating wether the parse was successfull or not</returns>
    public static T Parse<T>(object obj, T defaultValue = default)
    {
        T result;
        TryParse(obj, CultureInfo.CurrentCulture, out result, defaultValue);
        return result;
    }
    public static T Parse<T>(object obj, CultureInfo cultureInfo, T defaultValue = default)
    {
        T result;
        TryParse(obj, cultureInfo, out result, defaultValue);
        return result;
    }

    /// <summary>
    /// A convenience function to determine if a source function is of a given type
    /// </summary>
    /// <param name="obj">source object</param>
    /// <typeparam name="T">Type to qualify source against</typeparam>
    /// <returns>indicates whether source can be appropriately parsed in the target type</returns>
    public static bool IsType<T>(object obj)
    {
        return TryParse(obj, CultureInfo.CurrentCulture, out T _);
    }
    public static bool IsType<T>(object obj, CultureInfo cultureInfo)
    {
        return TryParse(obj, cultureInfo, out T _);
    }

    /// <summary>
    /// The cornerstone of the type inference system; Attempts to parse an unqualified object into a strongly typed target
    /// </summary>
    /// <param name="obj">Soure object</param>
    /// <param name="result">Output parameter containing the best effort conversion of obj into strongly typed <P>T</P></param>
    /// <param name="defaultValue">default value of output parameterT, typically default(T)</param>
    /// <typeparam name="T">Target type for conversion, T can be Nullable</typeparam>
    public static bool TryParse<T>(object obj, out T result, T defaultValue = default)
    {
        return TryParse(obj, CultureInfo.CurrentCulture, out result, defaultValue);
    }
    public static bool TryParse<T>(object obj, CultureInfo cultureInfo, out T result, T defaultValue = default)
    {
        var retVal = false;
        var isNullable = false;

        // The result starts as the default value, so every failed path returns defaultValue rather
        // than default(T).
        result = defaultValue;

        //Detect if T is Nullable
        var baseType = Nullable.GetUnderlyingType(typeof(T));
        if (baseType != null)
            isNullable = true;

        else
            //nope, normal type
            baseType = typeof(T);

        //easy one first; if obj is already a T just provide it
        if (obj is T)
        {
            retVal = true;
            // ChangeType is still applied when obj is already a T; for Nullable types this passes
            // through the underlying type.
            result = ExtendedChangeType<T>(obj, baseType);
        }

        //Lazy way out
        else if (obj == null || Convert.IsDBNull(obj))
        {
            //null is good output for nullables
            retVal = isNullable;
        }
        //Strings are nullable so we finally know if  T is Nullable and we have an empty/blank string to our data
        //all empty/blank strings shall be retuned as nulls
        else if (obj is string && (string.IsNullOrEmpty(obj.ToString().Trim()) || string.IsNullOrWhiteSpace(obj.ToString().Trim())))
        {
            retVal = isNullable;
        }
        else
        {
            // actual parsing work
            var targetTypecode = Type.GetTypeCode(baseType);
            // NumberStyles.Any allows currency symbols, exponents and parentheses for negatives,
            // so "(1,5)" can parse as negative in some cultures.
            NumberStyles styles = NumberStyles.Any;
            // Integer parsing does not allow a decimal point, so "3.0" is rejected as an int.
            NumberStyles unsignedStyles = NumberStyles.AllowLeadingSign | NumberStyles.AllowLeadingWhite | NumberStyles.AllowThousands | NumberStyles.AllowTrailingWhite;

            switch (targetTypecode)
            {
                case TypeCode.Char:
                    // Char is never parsed, so IsType<char> is always false for non-char input.
                    break;
                case TypeCode.Boolean:
                    if (TryParseBool(obj.ToString(), out var parsedBool))
                    {
                        retVal = true;
                        result = ExtendedChangeType<T>(parsedBool, baseType);
                    }
                    break;
                case TypeCode.DateTime:
                    if (TryParseDate(obj.ToString(), cultureInfo, out var parsedDate))
                    {
                        retVal = true;
                        result = ExtendedChangeType<T>(parsedDate, baseType);
                    }
                    break;
                case TypeCode.Object:
                    // Object targets that are not already a T go through the type's converter.
                    goto default;
                case TypeCode.String:
                    retVal = true;
                    result = ExtendedChangeType<T>(obj.ToString(), baseType);
                    break;
                case TypeCode.Decimal:
                    if (decimal.TryParse(obj.ToString(), styles, cultureInfo, out decimal parsedDecimal))
                    {
                        retVal = true;
                        result = ExtendedChangeType<T>(parsedDecimal, baseType);
                    }
                    break;
                case TypeCode.Double:
                    if (double.TryParse(obj.ToString(), styles, cultureInfo, out var parsedDouble))
                    {
                        retVal = true;
                        result = ExtendedChangeType<T>(parsedDouble, baseType);
                    }
                    break;
                case TypeCode.Single:
                    if (float.TryParse(obj.ToString(), styles, cultureInfo, out var parsedFloat))
                    {
                        retVal = true;
                        result = ExtendedChangeType<T>(parsedFloat, baseType);
                    }
                    break;
                case TypeCode.Int16:
                    if (short.TryParse(obj.ToString(), unsignedStyles, cultureInfo, out var parsedShort))
                    {
                        retVal = true;
                        result = ExtendedChangeType<T>(parsedShort, baseType);
                    }
                    break;
                case TypeCode.Int32:
                    if (int.TryParse(obj.ToString(), unsignedStyles, cultureInfo, out var parsedInt))
                    {
                        retVal = true;
                        result = ExtendedChangeType<T>(parsedInt, baseType);
                    }
                    break;
                case TypeCode.Int64:
                    if (long.TryParse(obj.ToString(), unsignedStyles, cultureInfo, out var parsedLong))
                    {
                        retVal = true;
                        result = ExtendedChangeType<T>(parsedLong, baseType);
                    }
                    break;
                case TypeCode.Byte:
                    if (byte.TryParse(obj.ToString(), unsignedStyles, cultureInfo, out var parsedByte))
                    {
                        retVal = true;
                        result = ExtendedChangeType<T>(parsedByte, baseType);
                    }
                    break;
                case TypeCode.SByte:
                    if (sbyte.TryParse(obj.ToString(), unsignedStyles, cultureInfo, out var parsedSByte))
                    {
                        retVal = true;
                        result = ExtendedChangeType<T>(parsedSByte, baseType);
                    }
                    break;
                case TypeCode.UInt16:
                    if (ushort.TryParse(obj.ToString(), unsignedStyles, cultureInfo, out var parsedUInt16))
                    {
                        retVal = true;
                        result = ExtendedChangeType<T>(parsedUInt16, baseType);
                    }
                    break;
                case TypeCode.UInt32:
                    if (uint.TryParse(obj.ToString(), unsignedStyles, cultureInfo, out var parsedUInt32))
                    {
                        retVal = true;
                        result = ExtendedChangeType<T>(parsedUInt32, baseType);
                    }
                    break;
                case TypeCode.UInt64:
                    if (ulong.TryParse(obj.ToString(), unsignedStyles, cultureInfo, out var parsedUInt64))
                    {
                        retVal = true;
                        result = ExtendedChangeType<T>(parsedUInt64, baseType);
                    }
                    break;
                default:
                    {
                        //this functionality is for objects of a complex custom type with a provided custom TypeConverter
                        var converter = TypeDescriptor.GetConverter(baseType);

                        // Types with no TypeConverter fall back to the base converter, which
                        // accepts only strings, so results depend on the target type.
                        if (converter.CanConvertFrom(obj.GetType()))
                        {
                            retVal = true;
                            result = (T)(converter.ConvertFrom(obj));
                        }
                    }
                    break;
            }

        }

        return retVal;
    }

    /// <summary>
    /// Performs basic type or enum conversion based on the supplied information - Note this may return default(T) for some typecasts
    /// </summary>
    /// <param name="inputValue"></param>
    /// <param name="destinationType"></param>
    /// <typeparam name="T"></typeparam>
    /// <returns></returns>
    private static T ExtendedChangeType<T>(object inputValue, Type destinationType)
    {
        // Enums are built from their numeric value; a number with no matching name still becomes
        // an enum value.
        if (destinationType.IsEnum)
            return (T)Enum.ToObject(destinationType, inputValue);

        return (T)Convert.ChangeType(inputValue, destinationType);
    }

}
