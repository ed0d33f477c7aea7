/*
 * Works with backup file names as plain strings. The constructor splits a path into folder,
 * machine label, time stamp and its two extensions. Instance methods use the folder and label to
 * build names and wildcard masks for new xva, xmaster and xdiff files, and to list existing ones
 * sorted by the stamp in their names. ResolvePathTokens expands placeholder tokens in a path
 * template from the clock, the environment, a XenAPI VM and a job. Stamps are written with
 * DATE_FORMAT in the Australian English culture and parsed back the same way by the comparers, so
 * the two must stay in step.
 */
using Melvevan.Libraries.VelviTia.Files;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

using Obmeno.Core.Jobs;

using XenAPI;

namespace Obmeno.Core.ObmenoFiles
{
    public class ObmenoFileInfo
    {
        public string ObmenoFile { get; set; }
        public string BaseMachinePath { get; set; }
        public string BaseMachineLabel { get; set; }
        public string FileTimeStampLabel { get; set; }
        public DateTime FileTimeStamp { get; set; }
        public string BaseExtension { get; set; }
        public string SuffixExtension { get; set; }
        public string ProcessingFile { get; set; }

        /// <summary>
        /// This is the stamp written into generated names and parsed by GetBackupDate; it is the
        /// same pattern as the legacy format of the master and diff classes.
        /// </summary>
        public const string DATE_FORMAT = "yyyy-MMM-dd-HH-mm";
        public const string GZIP_EXTENSION = ".xva.gz";
        public const string PROCESSING_EXTENSION = ".processing";
        public const string P_MachineName = "#M#";
        public const string P_UserName = "#U#";
        public const string P_Date = "#D#";
        public const string P_Time = "#T#";
        public const string P_VMName = "#VM#";
        public const string P_GroupName = "#G#";
        public const string P_JobName = "#J#";
        public const string P_DayOfWeek = "#dw#";
        public const string P_DayOfYear = "#dy#";
        /// <summary>
        /// The percent tokens below are not replaced by name; ResolvePathTokens treats any text
        /// between two percent signs as a DateTime format string.
        /// </summary>
        public const string P_Year = "%yyyy%";
        public const string P_Month = "%MMM%";
        public const string P_Day = "%ddd%";
        public const string P_Custom = "%dd-MMM-yyyy hh:mm:ss%";

        public static string ResolvePathTokens(string sTokens, VM oVM, ObmenoJob oJob)
        {
            string sValue = "";
            string sSplit;
            string sCustom = "";

            // A null or empty template returns an empty string.
            if (!string.IsNullOrEmpty(sTokens))
            {
                System.DateTime oDateTime = System.DateTime.Now;
                string sDate = oDateTime.ToString("ddMMyyyy");
                // "hh" is the 12-hour clock, so 14:05:09 gives "020509".
                string sTime = oDateTime.ToString("hhmmss");

                sValue = sTokens;
                // Characters that Windows rejects in file names are removed before any token is
                // expanded, so a custom date pattern cannot contain ':' and the time part of
                // P_Custom becomes "hhmmss".
                sValue = sValue.Replace(":", "");
                sValue = sValue.Replace("*", "");
                sValue = sValue.Replace("?", "");
                sValue = sValue.Replace("<", "");
                sValue = sValue.Replace(">", "");
                sValue = sValue.Replace("|", "");
                sValue = sValue.Replace(Convert.ToChar(34), '"');

                sValue = sValue.Replace(P_UserName, FileHelpers.CleanFileName(Environment.UserName));

                sValue = sValue.Replace(P_MachineName, FileHelpers.CleanFileName(Environment.MachineName));

                sValue = sValue.Replace(P_Date, sDate);

                sValue = sValue.Replace(P_Time, sTime);

                // Without a VM the #VM# token stays in the result, as do #G# and #J# when the job,
                // its group or its name is missing.
                if (oVM != null)
                    sValue = sValue.Replace(P_VMName, FileHelpers.CleanFileName(oVM.name_label));

                // The weekday is written as its name, so Monday gives "Monday".
                sValue = sValue.Replace(P_DayOfWeek, Convert.ToString(oDateTime.DayOfWeek));
                // The day of the year is shifted by one, so 1 January gives "2".
                sValue = sValue.Replace(P_DayOfYear, Convert.ToString(oDateTime.DayOfYear + 1));

                if (oJob != null)
                {
                    if (!string.IsNullOrEmpty(oJob.Group))
                        sValue = sValue.Replace(P_GroupName, FileHelpers.CleanFileName(oJob.Group));
                    if (!string.IsNullOrEmpty(oJob.DisplayName))
                        sValue = sValue.Replace(P_JobName, FileHelpers.CleanFileName(oJob.DisplayName));
                }

                if (sValue != "")
                {
                    // Each pass takes the first percent sign and the next one after it, formats
                    // the text between them with the current time, and replaces every copy of that
                    // percent-wrapped text. A pattern the formatter rejects is kept as literal
                    // text. The scan restarts from the start of the string, and a lone percent
                    // sign with no partner ends the loop and stays in the result. For example,
                    // "%yyyy%_%MM%" becomes the year, an underscore and the two-digit month.
                    int iStart = sValue.IndexOf("%");
                    int iEnd = 0;
                    while (!(iStart == -1 | iEnd == -1))
                    {
                        iEnd = sValue.IndexOf("%", iStart + 1);
                        if (!(iEnd == -1) & iEnd > iStart)
                        {
                            sSplit = sValue.Substring(iStart + 1, iEnd - iStart - 1);
                            try
                            {
                                // An empty pair "%%" is replaced with the previous pair's result,
                                // or with nothing if it is the first pair.
                                if (sSplit != "")
                                    sCustom = oDateTime.ToString(sSplit);
                            }
                            catch
                            {
                                sCustom = sSplit;
                            }
                            sValue = sValue.Replace("%" + sSplit + "%", sCustom);
                        }
                        iStart = sValue.IndexOf("%");
                    }
                }
                if (string.IsNullOrEmpty(sValue))
                    sValue = "";
            }

            return sValue;
        }

        /// <summary>
        /// Peels the name from the right: first an xmaster, xdiff or .processing suffix, then an
        /// .obmeno or .xva base extension, then splits on the splitter. For
        /// "D:\B\web#S.xva.processing" this gives SuffixExtension ".processing", BaseExtension
        /// ".xva", label "web" and stamp label S. SuffixExtension holds "xmaster" and "xdiff"
        /// without a dot but ".processing" with one.
        /// </summary>
        public ObmenoFileInfo(string sObmenoFile)
        {
            string sFile = sObmenoFile;
            ObmenoFile = sObmenoFile;
            ProcessingFile = ObmenoFile + PROCESSING_EXTENSION;
            BaseMachinePath = Path.GetDirectoryName(sFile);
            if (sFile.EndsWith("xmaster"))
            {
                SuffixExtension = "xmaster";
                sFile = Path.GetFileNameWithoutExtension(sFile);
            }
            else if (sFile.EndsWith("xdiff"))
            {
                SuffixExtension = "xdiff";
                sFile = Path.GetFileNameWithoutExtension(sFile);
            }
            else if (sFile.EndsWith(PROCESSING_EXTENSION))
            {
                SuffixExtension = PROCESSING_EXTENSION;
                sFile = Path.GetFileNameWithoutExtension(sFile);
            }
            if (sFile.EndsWith(".obmeno"))
            {
                BaseExtension = ".obmeno";
                sFile = Path.GetFileNameWithoutExtension(sFile);
            }
            else if (sFile.EndsWith(".xva"))
            {
                BaseExtension = ".xva";
                sFile = Path.GetFileNameWithoutExtension(sFile);
            }
            // Convert.ToChar needs a one-character string, so a longer FILENAME_SPLITTER throws
            // here. If no known extension was stripped, sFile still holds the folder and
            // extension, and they end up in the label and stamp.
            string[] sSplit = sFile.Split(new char[] { Convert.ToChar(BaseObmenoFile.FILENAME_SPLITTER) });
            if (sSplit.Length >= 2)
            {
                BaseMachineLabel = sSplit[0];
                FileTimeStampLabel = sSplit[1].Split('.')[0];
                DateTime dtFileTimeStamp = DateTime.MinValue;
                // A stamp that matches neither culture leaves FileTimeStamp at DateTime.MinValue;
                // a name with no splitter leaves the stamp fields unset.
                if (!DateTime.TryParseExact(FileTimeStampLabel, DATE_FORMAT, new CultureInfo("EN-au"), DateTimeStyles.AssumeLocal, out dtFileTimeStamp))
                    DateTime.TryParseExact(FileTimeStampLabel, DATE_FORMAT, (IFormatProvider)null, DateTimeStyles.AssumeLocal, out dtFileTimeStamp);
                FileTimeStamp = dtFileTimeStamp;
            }
            else if (sSplit.Length == 1)
                BaseMachineLabel = sSplit[0];
        }

        public bool IsDifferentialFile
        {
            get
            {
                return SuffixExtension == "xdiff";
            }
        }

        /// <summary>
        /// Splits the whole string with its folder included, so a splitter character in a folder
        /// name shifts the parts. No splitter gives DateTime.MaxValue, putting such names last; a
        /// stamp that fails to parse gives DateTime.MinValue, putting it first.
        /// </summary>
        public static DateTime GetBackupDate(string sObmenoFile)
        {
            DateTime dtBackupDate = DateTime.MaxValue;
            string[] sSplit = sObmenoFile.Split(new char[] { Convert.ToChar(BaseObmenoFile.FILENAME_SPLITTER) });
            if (sSplit.Length >= 2)
            {
                string sDateStamp = sSplit[1].Split(".".ToCharArray())[0];
                if (!DateTime.TryParseExact(sDateStamp, DATE_FORMAT, new CultureInfo("EN-au"), DateTimeStyles.AssumeLocal, out dtBackupDate))
                    DateTime.TryParseExact(sDateStamp, DATE_FORMAT, (IFormatProvider)null, DateTimeStyles.AssumeLocal, out dtBackupDate);
            }
            return dtBackupDate;
        }
        /// <summary>
        /// Reads the set number from the inner extension: "web#S.07.xmaster" gives ".07", then 7. A
        /// name with only one extension makes Remove throw on the empty string, and non-digits make
        /// Convert throw.
        /// </summary>
        public static int GetSetNumber(string sFile)
        {
            string sExt = Path.GetExtension(Path.GetFileNameWithoutExtension(sFile)).Remove(0, 1);
            return Convert.ToInt32(sExt);
        }

        #region File Lists

        /// <summary>
        /// Unlike BaseGetSiblingsInOrder, a missing folder throws from Directory.GetFiles.
        /// </summary>
        public static string[] GetObmenoFiles(string sPath, string sMask)
        {
            string[] sFiles = Directory.GetFiles(sPath, sMask);
            Array.Sort(sFiles, new BackupDateComparer());
            return sFiles;
        }

        [Obsolete]
        public string GetObmenoMaster(string sDiffFile)
        {
            string sSetNumber = Path.GetExtension(Path.GetFileNameWithoutExtension(sDiffFile)).Remove(0, 1);
            string sMasterFile = GetObmenoMasters(Convert.ToInt32(sSetNumber)).LastOrDefault<string>();
            return sMasterFile;
        }

        /// <summary>
        /// Takes the set number from the master's inner extension and lists this machine's diffs of
        /// that set in BaseMachinePath, oldest first.
        /// </summary>
        public string[] GetObmenoDiffs(string sMasterFile)
        {
            string sSetNumber = Path.GetExtension(Path.GetFileNameWithoutExtension(sMasterFile)).Remove(0, 1);
            string[] sDiffFiles = GetObmenoDiffs(Convert.ToInt32(sSetNumber));
            return sDiffFiles;
        }

        public string[] GetObmenoDiffs(int iSetNumber)
        {
            string[] sFiles = Directory.GetFiles(BaseMachinePath, GenerateDiffFileMask(iSetNumber));
            Array.Sort(sFiles, new BackupDateComparer());
            return sFiles;
        }

        [Obsolete]
        public string[] GetObmenoMasters(int iSetNumber)
        {
            string[] sFiles = Directory.GetFiles(BaseMachinePath, GenerateMasterFileMask(iSetNumber));
            Array.Sort(sFiles, new BackupDateComparer());
            return sFiles;
        }

        [Obsolete]
        public string[] GetObmenoMasters()
        {
            string[] sFiles = Directory.GetFiles(BaseMachinePath, GenerateMasterFileMask());
            Array.Sort(sFiles, new BackupDateComparer());
            return sFiles;
        }

        public string[] GetObmenoXVAs()
        {
            string[] sFiles = Directory.GetFiles(BaseMachinePath, GenerateXVAFileMask());
            Array.Sort(sFiles, new BackupDateComparer());
            return sFiles;
        }

        public class BackupDateComparer : IComparer<string>
        {
            public int Compare(string x, string y)
            {
                DateTime dtXDate = GetBackupDate(x);
                DateTime dtYDate = GetBackupDate(y);
                return dtXDate.CompareTo(dtYDate);
            }
        }

        /// <summary>
        /// Orders VMs newest first by the stamp in their name_label, the form GenerateSnapshotName
        /// produces.
        /// </summary>
        internal class ReverseBackupDateComparerVMs : IComparer<VM>
        {
            public int Compare(VM x, VM y)
            {
                DateTime dtXDate = GetBackupDate(x.name_label);
                DateTime dtYDate = GetBackupDate(y.name_label);
                return dtYDate.CompareTo(dtXDate);
            }
        }

        #endregion File Lists

        #region File Names

        /// <summary>
        /// Uses local time to the minute, so two names generated in the same minute get the same
        /// stamp.
        /// </summary>
        private static string DateStamp()
        {
            return DateTime.Now.ToString(DATE_FORMAT, new CultureInfo("EN-au"));
        }

        // new file with date time stamp
        public static string GenerateSnapshotName(string sMachineLabel)
        {
            return sMachineLabel + BaseObmenoFile.FILENAME_SPLITTER + DateStamp();
        }

        // new file with date time stamp
        public static string GenerateObmenoFileName(string sBackupLocation, string sMachineLabel)
        {
            string sObmenoFile = sMachineLabel + BaseObmenoFile.FILENAME_SPLITTER + DateStamp() + ".obmeno";
            sObmenoFile = Path.Combine(sBackupLocation, sObmenoFile);
            return sObmenoFile;
        }

        // From existing file (for differential backups)
        public string GenerateMasterFileName(int iSetNumber)
        {
            string sNewFile;
            string sSetNumber = iSetNumber.ToString("00");
            sNewFile = BaseMachineLabel + BaseObmenoFile.FILENAME_SPLITTER + DateStamp() + "." + sSetNumber + ".xmaster";
            sNewFile = Path.Combine(BaseMachinePath, sNewFile);
            return sNewFile;
        }

        /// <summary>
        /// When bInMachineSubFolder is set, the folder named after the machine is created under the
        /// backup location as a side effect of building the name.
        /// </summary>
        public static string GenerateXVAFileName(string sBackupLocation, string sMachineLabel, bool bInMachineSubFolder)
        {
            string sXVAFile = sMachineLabel + BaseObmenoFile.FILENAME_SPLITTER + DateStamp() + ".xva";

            if (bInMachineSubFolder)
            {
                string sFullPath = Path.Combine(sBackupLocation, sMachineLabel);
                Directory.CreateDirectory(sFullPath);
                sXVAFile = Path.Combine(sFullPath, sXVAFile);
            }
            else
                sXVAFile = Path.Combine(sBackupLocation, sXVAFile);

            return sXVAFile;
        }

        /// <summary>
        /// Builds the diff name from this file's processing name and the master's set. Master
        /// "web#M.07.xmaster" and ObmenoFile "D:\B\web#S.xva" give "D:\B\web#S.xva.processing",
        /// then "D:\B\web#S.xva.xdiff", then "D:\B\web#S.07.xdiff". Every ".xva" in the path is
        /// replaced, folders included.
        /// </summary>
        public string GenerateDiffFileName(string sMasterFile)
        {
            string sSnapNumber = Path.GetExtension(Path.GetFileNameWithoutExtension(sMasterFile));
            string sDiffFile = Path.ChangeExtension(ProcessingFile, "xdiff");
            sDiffFile = sDiffFile.Replace(".xva", sSnapNumber);
            return sDiffFile;
        }

        [Obsolete]
        public string GenerateMasterFileMask(int iSetNumber)
        {
            string sMasterFileMask = string.Format(ObmenoMasterFile.FILE_MASK, BaseMachineLabel, "*", iSetNumber.ToString("00"));
            return sMasterFileMask;
        }

        [Obsolete]
        public string GenerateMasterFileMask()
        {
            // "??" matches any two-character set number.
            string sMasterFileMask = string.Format(ObmenoMasterFile.FILE_MASK, BaseMachineLabel, "*", "??");
            return sMasterFileMask;
        }

        public string GenerateXVAFileMask()
        {
            string sXVAFileMask = $"{BaseMachineLabel}{BaseObmenoFile.FILENAME_SPLITTER}*.xva";
            return sXVAFileMask;
        }

        public string GenerateObmenoFileMask()
        {
            // Only the last extension of ObmenoFile is used, so a ".xva.processing" file gives a
            // mask ending "*.processing".
            string sObmenoFileMask = $"{BaseMachineLabel}{BaseObmenoFile.FILENAME_SPLITTER}*{Path.GetExtension(ObmenoFile)}";
            return sObmenoFileMask;
        }

        public string GenerateDiffFileMask(int iSetNumber)
        {
            string sDiffFileMask = string.Format(ObmenoDiffFile.FILE_MASK, BaseMachineLabel, "*", iSetNumber.ToString("00"));
            return sDiffFileMask;
        }
        #endregion File Names
    }
}
