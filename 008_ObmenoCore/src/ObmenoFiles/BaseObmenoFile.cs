/*
 * Holds what every backup file descriptor shares. Each subclass fills the path, virtual machine
 * name and backup date fields in its constructor, and these properties build the full and
 * in-progress file names from them. Static helpers list a folder's files that match a wildcard
 * mask in the order a comparer gives. They also convert dates to and from text with the Australian
 * English culture, falling back to the current culture when parsing.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace Obmeno.Core.ObmenoFiles
{
    public abstract class BaseObmenoFile
    {
        /// <summary>
        /// Separates the machine name from the rest of a file name. Derived static masks
        /// concatenate it when their type is initialized, so changing it later leaves those masks
        /// as they were.
        /// </summary>
        public static string FILENAME_SPLITTER { get; set; } = "#";
        public const string NEW_DATE_FORMAT = "yyMMddHHmm";
        public const string PROCESSING_EXTENSION = "processing";
        protected string _sVMName;
        protected DateTime _dtBackupDate;
        protected string _sPath;

        public abstract string DisplayName { get; }
        public abstract string Extension { get; }
        public abstract string Mask { get; }
        public abstract string FileName { get; }
        public abstract string FileType { get; }

        public string FullFileName
        {
            get
            {
                return System.IO.Path.Combine(Path, FileName);
            }
        }

        public string ProcessingFile
        {
            get
            {
                // Marks a file still being written, so a full name ending "web#x.xmaster" gives
                // one ending "web#x.xmaster.processing".
                return $"{FullFileName}.{PROCESSING_EXTENSION}";
            }
        }

        public string Path
        {
            get
            {
                return _sPath;
            }
        }

        public string VirtualMachineName
        {
            get
            {
                return _sVMName;
            }
        }

        public DateTime BackupDate
        {
            get
            {
                return _dtBackupDate;
            }
        }

        public string BackupDateString
        {
            get
            {
                return _dtBackupDate.ToLongDateString() + " " + _dtBackupDate.ToLongTimeString();
            }
        }

        public static string[] BaseGetSiblingsInOrder(string sPath, string sMask, IComparer<string> oComparer)
        {
            // An absent folder gives an empty array instead of an exception.
            string[] files = new string[0];
            if (Directory.Exists(sPath))
            {
                files = Directory.GetFiles(sPath, sMask);
                Array.Sort(files, oComparer);
            }
            return files;
        }

        protected static DateTime StringToDate(string sDateString, string sFormat)
        {
            // When both attempts fail, TryParseExact leaves the result at DateTime.MinValue, so
            // unparseable text sorts before every real date.
            if (!DateTime.TryParseExact(sDateString, sFormat, new CultureInfo("EN-au"), DateTimeStyles.AssumeLocal, out DateTime dateTime))
                DateTime.TryParseExact(sDateString, sFormat, (IFormatProvider)null, DateTimeStyles.AssumeLocal, out dateTime);
            return dateTime;
        }

        protected static string DateToString(DateTime dtDate, string sFormat)
        {
            return dtDate.ToString(sFormat, new CultureInfo("EN-au"));
        }


    }
}
