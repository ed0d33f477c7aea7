/*
 * Describes a delta file of a TruDiff set, named by the machine, the set id and a three-digit
 * delta number joined by '~', with the x2d extension. The backup date is not in the name:
 * GetBackupDate opens the file as a zip archive and parses its comment as a "yyMMddHHmm" stamp.
 * Because of this, parsing a full path needs the file to exist and be readable. Siblings are all
 * deltas of one machine and set in a folder, ordered by delta number, which reads names only.
 */
using Ionic.Zip;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Obmeno.Core.ObmenoFiles
{
    public class TruDiffDeltaFile : BaseObmenoFile
    {
        public const string FILE_EXTENSION = "x2d";
        public const string FILE_MASK = "{0}~{1}~{2}.x2d";

        readonly string _sSetId;
        readonly int _iDeltaNo;

        public TruDiffDeltaFile(string sPath, string sVMName, string sSetId, int iDeltaNo)
        {
            _sPath = sPath;
            _sVMName = sVMName;
            // Takes today's local date with the time set to midnight.
            _dtBackupDate = DateTime.Now.Date;
            _sSetId = sSetId;
            _iDeltaNo = iDeltaNo;
        }

        /// <summary>
        /// Expects "web~set~004.x2d", which gives delta 4. A name with fewer than three '~' parts
        /// throws, as does a file that cannot be opened as a zip.
        /// </summary>
        public TruDiffDeltaFile(string sFullFileName)
        {
            string[] oSplit = System.IO.Path.GetFileNameWithoutExtension(sFullFileName).Split("~".ToCharArray());
            _sPath = System.IO.Path.GetDirectoryName(sFullFileName);
            _sVMName = oSplit[0];
            _dtBackupDate = GetBackupDate(sFullFileName);
            _sSetId = oSplit[1];
            _iDeltaNo = Convert.ToInt32(oSplit[2]);
        }

        public string SetId
        {
            get
            {
                return _sSetId;
            }
        }

        public int DeltaNo
        {
            get
            {
                return _iDeltaNo;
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

        public override string FileName => string.Format(FILE_MASK, VirtualMachineName, _sSetId, _iDeltaNo.ToString("000"));

        public static string[] GetSiblingsInOrder(string sPath, string sVMName, string sSetId)
        {
            return BaseGetSiblingsInOrder(sPath, SiblingMask(sVMName, sSetId), new FileNameComparer());
        }

        public static string SiblingMask(string sVMName, string sSetId)
        {
            // Only the delta number is a wildcard, so every delta of the set matches.
            return string.Format(FILE_MASK, sVMName, sSetId, "*");
        }

        public static string GetSetId(string sFile)
        {
            string sSetId = null;
            string[] oSplit = System.IO.Path.GetFileNameWithoutExtension(sFile).Split("~".ToCharArray());
            if (oSplit.Count() > 0)
                sSetId = oSplit[1];
            return sSetId;
        }

        public static int GetDeltaNo(string sFile)
        {
            // Non-numeric delta text makes Convert throw, and a name with fewer than three parts
            // throws on the index.
            int iDeltaNo = -1;
            string[] oSplit = System.IO.Path.GetFileNameWithoutExtension(sFile).Split("~".ToCharArray());
            if (oSplit.Count() > 0)
                iDeltaNo = Convert.ToInt32(oSplit[2]);
            return iDeltaNo;
        }

        public static string GetVirtualMachineName(string sFile)
        {
            string sMachineName = null;
            string[] oSplit = System.IO.Path.GetFileNameWithoutExtension(sFile).Split("~".ToCharArray());
            if (oSplit.Count() > 0)
                sMachineName = oSplit[0];
            return sMachineName;
        }

        public static DateTime GetBackupDate(string sFile)
        {
            DateTime dtBackupDate = DateTime.MinValue;
            using (ZipFile oZip = new ZipFile(sFile))
            {
                // A comment that is not a valid stamp gives DateTime.MinValue through
                // StringToDate.
                dtBackupDate = StringToDate(oZip.Comment, BaseObmenoFile.NEW_DATE_FORMAT);
            }
            return dtBackupDate;
        }

        private class FileNameComparer : IComparer<string>
        {
            public int Compare(string x, string y)
            {
                // Compares numerically, so "010" sorts after "009"; unlike the date comparers, no
                // file is opened.
                int iXNo = GetDeltaNo(x);
                int iYNo = GetDeltaNo(y);
                return iXNo.CompareTo(iYNo);
            }
        }
    }
}
