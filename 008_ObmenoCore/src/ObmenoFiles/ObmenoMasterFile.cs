/*
 * Describes a legacy master backup whose name is the machine, the splitter, a "yyyy-MMM-dd-HH-mm"
 * stamp, a set number and the xmaster extension. Objects are built either from the parts or by
 * parsing a full path, and the static helpers read one part of a name without building an object.
 * Sibling lookup lists every master of a machine in a folder, whatever its set, and sorts them by
 * the stamp in their names, oldest first. The diff class sorts its own siblings with this class's
 * GetBackupDate as well.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Obmeno.Core.ObmenoFiles
{
    public class ObmenoMasterFile : BaseObmenoFile
    {
        public static readonly string FILE_MASK = "{0}" + FILENAME_SPLITTER + "{1}.{2}.xmaster";

        public const string LEGACY_DATE_FORMAT = "yyyy-MMM-dd-HH-mm";
        public const string FILE_EXTENSION = "xmaster";

        readonly int _iSetNo;

        public ObmenoMasterFile(string sPath, string sVMName, DateTime dtBackupDate, int iSetNo)
        {
            _sPath = sPath;
            _sVMName = sVMName;
            _dtBackupDate = dtBackupDate;
            _iSetNo = iSetNo;
        }

        /// <summary>
        /// Parses "web#S.007.xmaster" into machine "web", stamp S and set 7. A name missing the
        /// splitter or the set part throws, and an unparseable stamp becomes DateTime.MinValue.
        /// </summary>
        public ObmenoMasterFile(string sFullFileName)
        {
            string[] oSplit = System.IO.Path.GetFileNameWithoutExtension(sFullFileName).Split(FILENAME_SPLITTER.ToCharArray());
            _sPath = System.IO.Path.GetDirectoryName(sFullFileName);
            _sVMName = oSplit[0];
            string[] oDateNo = oSplit[1].Split(".".ToCharArray());
            _dtBackupDate = StringToDate(oDateNo[0], LEGACY_DATE_FORMAT);
            _iSetNo = Convert.ToInt32(oDateNo[1]);
        }

        public string SetId
        {
            get
            {
                return _iSetNo.ToString("000");
            }
        }

        public override string DisplayName
        {
            get
            {
                return $"{VirtualMachineName} [{SetId}]";
            }
        }

        public override string Extension
        {
            get
            {
                return FILE_EXTENSION;
            }
        }

        public override string Mask => FILE_MASK;

        public override string FileType
        {
            get
            {
                return "Master";
            }
        }

        /// <summary>
        /// Writes the set with three digits, so set 7 gives "web#S.007.xmaster".
        /// </summary>
        public override string FileName => string.Format(FILE_MASK, VirtualMachineName, DateToString(_dtBackupDate, LEGACY_DATE_FORMAT), _iSetNo.ToString("000"));

        public static string[] GetSiblingsInOrder(string sPath, string sVMName)
        {
            return BaseGetSiblingsInOrder(sPath, SiblingMask(sVMName), new FileNameComparer());
        }

        public static string SiblingMask(string sVMName)
        {
            // Both the stamp and the set are wildcards, so every set of the machine matches.
            return string.Format(FILE_MASK, sVMName, "*", "*");
        }

        /// <summary>
        /// Returns the set text as written, such as "007", not a number; a name without a splitter
        /// throws.
        /// </summary>
        public static string GetSetId(string sFile)
        {
            string sSetId = null;
            string[] oSplit = System.IO.Path.GetFileNameWithoutExtension(sFile).Split(FILENAME_SPLITTER.ToCharArray());
            string[] oDateNo = oSplit[1].Split(".".ToCharArray());
            sSetId = oDateNo[1];
            return sSetId;
        }

        public static string GetVirtualMachineName(string sFile)
        {
            string sMachineName = null;
            string[] oSplit = System.IO.Path.GetFileNameWithoutExtension(sFile).Split(FILENAME_SPLITTER.ToCharArray());
            if (oSplit.Count() > 0)
                sMachineName = oSplit.First<string>();
            return sMachineName;
        }

        public static DateTime GetBackupDate(string sFile)
        {
            // A name with no splitter keeps DateTime.MaxValue and so sorts last; a failed parse
            // gives DateTime.MinValue.
            DateTime dtBackupDate = DateTime.MaxValue;
            string[] sTemp = System.IO.Path.GetFileNameWithoutExtension(sFile).Split(FILENAME_SPLITTER.ToCharArray());
            if (sTemp.Length >= 2)
            {
                string dateStamp = sTemp[1].Split(".".ToCharArray())[0];
                dtBackupDate = StringToDate(dateStamp, LEGACY_DATE_FORMAT);
            }
            return dtBackupDate;
        }

        private class FileNameComparer : IComparer<string>
        {
            public int Compare(string x, string y)
            {
                DateTime dtXDate = GetBackupDate(x);
                DateTime dtYDate = GetBackupDate(y);
                return dtXDate.CompareTo(dtYDate);
            }
        }
    }
}
