/*
 * Describes a legacy differential backup whose name is the machine, the splitter, a
 * "yyyy-MMM-dd-HH-mm" stamp, a set number and the xdiff extension. One constructor takes the parts
 * and the other parses them back out of a full path. The static helpers read single parts of a
 * name without building an object. Sibling lookup lists the diffs of one machine and set in a
 * folder and sorts them by the stamp in their names, oldest first.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Obmeno.Core.ObmenoFiles
{
    public class ObmenoDiffFile : BaseObmenoFile
    {
        /// <summary>
        /// The placeholders are machine name, date stamp and set number, so machine "web", stamp S
        /// and set 7 give "web#S.07.xdiff" with the default splitter.
        /// </summary>
        public static readonly string FILE_MASK = "{0}" + FILENAME_SPLITTER + "{1}.{2}.xdiff";
        public const string LEGACY_DATE_FORMAT = "yyyy-MMM-dd-HH-mm";
        public const string FILE_EXTENSION = "xdiff";

        readonly int _iSetNo;

        public ObmenoDiffFile(string sPath, string sVMName, DateTime dtBackupDate, int iSetNo)
        {
            _sPath = sPath;
            _sVMName = sVMName;
            _dtBackupDate = dtBackupDate;
            _iSetNo = iSetNo;
        }

        /// <summary>
        /// Expects "machine#stamp.set.xdiff": the extension is dropped, the name is split on the
        /// splitter, then the second part is split on '.'. A name without a splitter or a set
        /// number throws, and an unparseable stamp gives DateTime.MinValue.
        /// </summary>
        public ObmenoDiffFile(string sFullFileName)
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
                // Pads to three digits for display, while FileName and SiblingMask write the set
                // with two, so set 7 shows as "007" but appears in the name as ".07".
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

        public override string FileType
        {
            get
            {
                return "Diff";
            }
        }

        public override string Mask => FILE_MASK;

        public override string FileName => string.Format(FILE_MASK, _sVMName, DateToString(_dtBackupDate, LEGACY_DATE_FORMAT), _iSetNo.ToString("00"));

        public static string[] GetSiblingsInOrder(string sPath, string sVMName, int iSetNo)
        {
            return BaseGetSiblingsInOrder(sPath, SiblingMask(sVMName, iSetNo), new FileNameComparer());
        }

        public static string SiblingMask(string sVMName, int iSetNo)
        {
            // Only the date stamp is a wildcard, so set 7 of "web" gives "web#*.07.xdiff".
            return string.Format(FILE_MASK, sVMName, "*", iSetNo.ToString("00"));
        }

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
            // A name with no splitter keeps DateTime.MaxValue and so sorts after every dated file;
            // a stamp that fails to parse gives DateTime.MinValue.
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
                // Uses the master-file parser, which reads the same legacy stamp format from the
                // same position in the name.
                DateTime dtXDate = ObmenoMasterFile.GetBackupDate(x);
                DateTime dtYDate = ObmenoMasterFile.GetBackupDate(y);
                return dtXDate.CompareTo(dtYDate);
            }
        }


    }
}
