/*
 * Builds, parses and sorts backup file names made of a machine label, a splitter, a timestamp, an
 * optional set number and extensions, and identifies a backup file's compression from its leading
 * bytes. ResolvePathTokens expands '#'-delimited tokens and '%'-delimited date formats in path
 * templates. The constructor splits an existing path into directory, label, timestamp and
 * extensions. The instance mask and lookup methods then search BaseMachinePath with masks built
 * from BaseMachineLabel, so they depend on a constructed instance. Static generators stamp new
 * names with DateStamp, and every listing is ordered by BackupDateComparer, which reads the
 * timestamp from the name rather than from the file system.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using XenAPI;
using Obmeno.Core.Jobs;
using System.Data.SqlTypes;
using System.Globalization;
using Obmeno.Core.Properties;
using Ionic.Zip;
using Melvevan.Libraries.VelviTia.Files;
using Obmeno.Core.Settings;
using ObmenoStandardFile = Obmeno.Core.ObmenoFiles.ObmenoStandardFile;

namespace Obmeno.Core.Artifacts
{
    public class ObmenoFileInfo
    {

        /// <summary>
        /// The month is an abbreviated name, so a stamp is a four-digit year, a three-letter month,
        /// then day, hour and minute on a 24-hour clock, all separated by hyphens; the same format
        /// is used to write names and to parse them back.
        /// </summary>
        public const string DATE_FORMAT = "yyyy-MMM-dd-HH-mm";
        public const string PROCESSING_EXTENSION = ".processing";
        private const string GZIP_EXTENSION = ".xva.gz";

        //Obmeno tokens
        //use verbose names to ensure they don't appear in machine/vm names

        public const string P_MachineName = "#M#";
        public const string P_UserName = "#U#";
        public const string P_Date = "#D#";
        public const string P_Time = "#T#";
        public const string P_VMName = "#VM#";
        public const string P_GroupName = "#G#";
        public const string P_JobName = "#J#";
        public const string P_ControlType = "#C#";
        public const string P_DayOfWeek = "#dw#";
        public const string P_DayOfYear = "#dy#";

        //Shared DateTime tokens
        //Use percentage delimiters to handle Date/Time in job names and paths
        public const string P_Year = "%yyyy%";
        public const string P_Month = "%MMM%";
        public const string P_Day = "%ddd%";
        public const string P_Custom = "%dd-MMM-yyyy hh:mm:ss%";


        public string ObmenoFile { get; set; }
        public string BaseMachinePath { get; set; }
        public string BaseMachineLabel { get; set; }
        public string FileTimeStampLabel { get; set; }
        /// <summary>
        /// Parsed form of FileTimeStampLabel, or DateTime.MinValue when that label does not match
        /// DATE_FORMAT in either culture.
        /// </summary>
        public DateTime FileTimeStamp { get; set; }
        public string BaseExtension { get; set; }
        public string SuffixExtension { get; set; }
        /// <summary>
        /// Full path with PROCESSING_EXTENSION appended; GenerateDiffFileName derives diff names
        /// from it.
        /// </summary>
        public string ProcessingFile { get; set; }



        /// <summary>
        /// Returns an empty string for null or empty input. Otherwise it strips characters not
        /// allowed in Windows file names, replaces the '#' tokens, and then expands each '%...%'
        /// pair as a DateTime format of the single 'now' captured at the start, so every token in
        /// one call uses the same instant.
        /// </summary>
        public static string ResolvePathTokens(string sTokens, VM oVM, ObmenoJob oJob, SavedLocation savedLocation)
        {
            var sPath = "";

            if (!string.IsNullOrEmpty(sTokens))
            {
                var now = DateTime.Now;

                var sDate = now.ToString("ddMMyyyy");
                // hh is the 12-hour hour with no AM/PM marker, so 14:05:09 gives 020509.
                var sTime = now.ToString("hhmmss");
         
                sPath = sTokens;



                // Stripping runs before any token is replaced, so colons inside a template such as
                // P_Custom are removed too: '%dd-MMM-yyyy hh:mm:ss%' becomes '%dd-MMM-yyyy
                // hhmmss%', and its time comes out without separators. Substituted values are not
                // stripped here; they pass through CleanFileName instead.
                sPath = sPath.Replace(":", "");
                sPath = sPath.Replace("*", "");
                sPath = sPath.Replace("?", "");
                sPath = sPath.Replace("<", "");
                sPath = sPath.Replace(">", "");
                sPath = sPath.Replace("|", "");
                sPath = sPath.Replace(Convert.ToChar(34), '\x22');


                //Obmeno tokens
                sPath = sPath.Replace(P_UserName, FileHelpers.CleanFileName(Environment.UserName));
                sPath = sPath.Replace(P_MachineName, FileHelpers.CleanFileName(Environment.MachineName));
                sPath = sPath.Replace(P_Date, sDate);
                sPath = sPath.Replace(P_Time, sTime);
                // Without a VM, the #VM# token stays in the path as literal text; the group and
                // job tokens likewise stay when the job or its value is missing.
                if (oVM != null)
                    sPath = sPath.Replace(P_VMName, oVM.name_label.CleanFileName());

                // DayOfWeek counts Sunday as 0, so the result runs from 1 for Sunday to 7 for
                // Saturday.
                sPath = sPath.Replace(P_DayOfWeek, Convert.ToString((int)now.DayOfWeek + 1));
                // DayOfYear already starts at 1, so the first of January yields 2 here.
                sPath = sPath.Replace(P_DayOfYear, Convert.ToString(now.DayOfYear + 1));

                if (oJob != null)
                {
                    if (!string.IsNullOrEmpty(oJob.Group))
                        sPath = sPath.Replace(P_GroupName, oJob.Group.CleanFileName());
                      if (!string.IsNullOrEmpty(oJob.DisplayName))
                        sPath = sPath.Replace(P_JobName, oJob.DisplayName.CleanFileName());

                    // The else pairs with the IsLocalFileSystem check, so with no saved location
                    // the #C# token is left unchanged; it is only considered when a job is given.
                    if (savedLocation!= null )
                        if (savedLocation.IsLocalFileSystem)
                        sPath = sPath.Replace(P_ControlType, "ObmenoControlled");
                    else
                            sPath = sPath.Replace(P_ControlType, "HypervisorControlled");

                }

                //divide the date and time variables
                if (sPath != "")
                {
                    // Takes the first '%' and the next '%' after it, formats the text between them
                    // with now, and replaces every copy of that '%text%' in the path. The search
                    // then restarts from the beginning of the updated path. For example,
                    // 'Backup_%yyyy%' becomes 'Backup_' followed by the four-digit year. The loop
                    // ends once fewer than two '%' remain.
                    var i = sPath.IndexOf("%");
                    var j = 0;
                    var sOutput = "";

                    while (!(i == -1) & !(j == -1))
                    {
                        j = sPath.IndexOf("%", i + 1);
                        if (!(j == -1) & j > i)
                        {
                            //get the literal and make the substitution
                            var s = sPath.Substring(i + 1, j - i - 1);
                            try
                            {
                                if (s != "")
                                    sOutput = now.ToString(s);
                            }
                            catch
                            {
                                // If formatting throws, the inner text is kept as is, without its
                                // '%' delimiters.
                                sOutput = s;
                            }
                            sPath = sPath.Replace("%" + s + "%", sOutput);
                        }
                        i = sPath.IndexOf("%");
                    }
                }
                //final sanity check on format
                if (string.IsNullOrEmpty(sPath))
                    sPath = "";
            }

            return sPath;
        }


        /// <summary>
        /// Opens the file read-only and classifies its header. For a zip archive it looks one level
        /// deeper: the first entry's own header turns Zip into ZipZip, ZipGZip or ZipZStd, and an
        /// entry with no recognised header leaves the result as Zip.
        /// </summary>
        public static CompressionTypeEnum GetCompressionType(string sObmenoFile)
        {

            using (var testStream = new FileStream(sObmenoFile, FileMode.Open, FileAccess.Read, FileShare.Read))
            {
                var format = ParseCompresionType(testStream);
                if (format == CompressionTypeEnum.Zip)
                {
                    using (var oZip = new ZipFile(sObmenoFile))
                    {
                    var oZipFile = oZip.Entries.ElementAtOrDefault(0);

                    oZip.ParallelDeflateThreshold = 0;

                    using (var testStream2 = oZipFile.OpenReader())
                    {
                        var format2 = ParseCompresionType(testStream2);

                        switch (format2)
                        {
                            case CompressionTypeEnum.Zip:
                                format = CompressionTypeEnum.ZipZip;
                                break;
                            case CompressionTypeEnum.GZip:
                                format = CompressionTypeEnum.ZipGZip;
                                break;
                            case CompressionTypeEnum.ZStd:
                                format = CompressionTypeEnum.ZipZStd;
                                break;
                        }
                    }
                    }
                }
                return format;
            }
        }
        /// <summary>
        /// Reads up to 100 bytes and checks signatures in order, returning the first match: an
        /// uncompressed XVA begins with the text 'ova.xml', a zip with 'PK', gzip with bytes 0x1F
        /// 0x8B, and Zstandard with the frame magic 0x28 B5 2F FD. Anything else reports None,
        /// including a short or empty stream whose unread buffer bytes stay zero.
        /// </summary>
        private static CompressionTypeEnum ParseCompresionType(System.IO.Stream testStream)
        {
            var testBytes = new Byte[100];

            // Streams that cannot seek, such as a zip entry reader, are read from their current
            // position.
            if (testStream.CanSeek)
                testStream.Seek(0, SeekOrigin.Begin);

            testStream.Read(testBytes, 0, testBytes.Length);

            var testHeader = System.Text.Encoding.Default.GetString(testBytes);
            if (testHeader.StartsWith("ova.xml"))
            {
                return CompressionTypeEnum.None;
            }
            if (testHeader.StartsWith("PK"))
            {
                return CompressionTypeEnum.Zip;
            }
            if (testBytes[0] == 31 && testBytes[1] == 139)
            {
                return CompressionTypeEnum.GZip;
            }
            if (testBytes[0] == 40 && testBytes[1] == 181 && testBytes[2] == 47 && testBytes[3] == 253)
            {
                return CompressionTypeEnum.ZStd;
            }
            
            return CompressionTypeEnum.None;
        }
        /// <summary>
        /// Strips at most one suffix extension and then at most one base extension from the end of
        /// the name, then splits the rest on FILENAME_SPLITTER. The first part becomes
        /// BaseMachineLabel and the second becomes FileTimeStampLabel. Further parts are ignored,
        /// and with only one part just the label is set. Example: '&lt;dir&gt;\vm1' + splitter +
        /// stamp + XBACKUP_EXTENSION gives BaseMachinePath '&lt;dir&gt;', BaseExtension
        /// XBACKUP_EXTENSION, no SuffixExtension, and label 'vm1'.
        /// </summary>
        public ObmenoFileInfo(string sObmenoFile)
        {
            var s = sObmenoFile;


            ObmenoFile = sObmenoFile;
            ProcessingFile = ObmenoFile + PROCESSING_EXTENSION;
           


            BaseMachinePath = System.IO.Path.GetDirectoryName(s);

            //SuffixExtension & BaseExtension are complementary but both are optional e.g. <File>.xmaster, <File>.xmaster.xbackup, <File>.xbackup, <File>
            //Strip off the processing and suffix 
            if (s.EndsWith(ObmenoMasterFile.FILE_EXTENSION))
            {
                SuffixExtension = ObmenoMasterFile.FILE_EXTENSION;
                // GetFileNameWithoutExtension drops the directory as well as the last extension,
                // so from here s holds only the file name.
                s = System.IO.Path.GetFileNameWithoutExtension(s);
            }
            else if (s.EndsWith(ObmenoDiffFile.FILE_EXTENSION))
            {
                SuffixExtension = ObmenoDiffFile.FILE_EXTENSION;
                s = System.IO.Path.GetFileNameWithoutExtension(s);
            }
            else
            if ( s.EndsWith(PROCESSING_EXTENSION))
            {
               SuffixExtension = PROCESSING_EXTENSION;
                s = System.IO.Path.GetFileNameWithoutExtension(s);
            }

            if (s.EndsWith(ObmenoStandardFile.XBACKUP_EXTENSION))
            {

                BaseExtension  = ObmenoStandardFile.XBACKUP_EXTENSION;
                s = System.IO.Path.GetFileNameWithoutExtension(s);
            }
            else if (s.EndsWith(ObmenoStandardFile.XVA_EXTENSION))
            {
                BaseExtension = ObmenoStandardFile.XVA_EXTENSION;
                s = System.IO.Path.GetFileNameWithoutExtension(s);
            }


            var parts = s.Split(Convert.ToChar(BaseObmenoFile.FILENAME_SPLITTER));

            if (parts.Length >= 2)
            {
                BaseMachineLabel = parts[0];
                FileTimeStampLabel = parts[1];

                var dt = DateTime.MinValue;

                // The date is parsed with the invariant culture first, then with the current culture.
                // If both attempts fail, FileTimeStamp stays DateTime.MinValue.
                if (!DateTime.TryParseExact(FileTimeStampLabel, DATE_FORMAT, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out dt))
                    DateTime.TryParseExact(FileTimeStampLabel, DATE_FORMAT, null, DateTimeStyles.AssumeLocal, out dt);

                FileTimeStamp = dt;
            }
            else if (parts.Length == 1)
                BaseMachineLabel = parts[0];

                


        }

        public bool IsDifferentialFile
        {
            // Only the diff suffix counts; a file still ending in PROCESSING_EXTENSION reports
            // false.
            get { return SuffixExtension == ObmenoDiffFile.FILE_EXTENSION; }
        }
        /// <summary>
        /// Reads the stamp from the second splitter-separated part of the path, cut at its first
        /// '.', so set numbers and extensions are ignored. A path with fewer than two parts returns
        /// DateTime.MaxValue. A part that fails both parses returns DateTime.MinValue, because
        /// TryParseExact resets its out value on failure. Under BackupDateComparer the first kind
        /// sorts last and the second sorts first.
        /// </summary>
        public static DateTime GetBackupDate(string sObmenoFile)
        {
            var dt = DateTime.MaxValue;
            var parts = sObmenoFile.Split(Convert.ToChar(BaseObmenoFile.FILENAME_SPLITTER));

            if (parts.Length >= 2)
            {


                string datePart = parts[1].Split(".".ToCharArray())[0];
                if (!DateTime.TryParseExact(datePart, DATE_FORMAT, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out dt))
                    DateTime.TryParseExact(datePart, DATE_FORMAT, null, DateTimeStyles.AssumeLocal, out dt);
            }
            return dt;
        }

        /// <summary>
        /// Parses the extension before the last one as an integer:
        /// 'vm&lt;sep&gt;&lt;stamp&gt;.07.xmaster' gives '07' and then 7. A name with no inner
        /// extension makes Remove throw ArgumentOutOfRangeException, and a non-numeric one makes
        /// Convert.ToInt32 throw FormatException.
        /// </summary>
        public static int GetSetNumber(string sFile)
        {
            var ext = System.IO.Path.GetExtension( System.IO.Path.GetFileNameWithoutExtension(sFile)).Remove(0, 1);
            return Convert.ToInt32(ext);
        }

        /// <summary>
        /// Lists files in sPath that match the wildcard mask, top directory only, sorted oldest
        /// first by the stamp in each name rather than by file times.
        /// </summary>
        public static string[] GetObmenoFiles(string sPath, string sMask)
        {

            var x = System.IO.Directory.GetFiles(sPath, sMask);
            Array.Sort(x, new BackupDateComparer());


            return x;
        }

        public class BackupDateComparer : IComparer<string>
        {
            /// <summary>
            /// Files with equal stamps compare as equal, and Array.Sort is not stable, so their
            /// relative order is not fixed.
            /// </summary>
            public int Compare(string x, string y)
            {

                var xValue = ObmenoFileInfo.GetBackupDate(x);
                var yValue = ObmenoFileInfo.GetBackupDate(y);

                return xValue.CompareTo(yValue);
            }
        }




        [Obsolete]
        public string GetObmenoMaster(string sDiffFile)
        {
            // Takes the set number from the diff name's inner extension; because the masters are
            // sorted oldest first, LastOrDefault returns the newest one, or null if there is none.
            var ext = System.IO.Path.GetExtension(System.IO.Path.GetFileNameWithoutExtension(sDiffFile)).Remove(0, 1);
            var m = GetObmenoMasters(Convert.ToInt32(ext)).LastOrDefault();
            return m;
        }






        public string[] GetObmenoDiffs(string sMasterFile)
        {
            // Uses the same inner-extension parsing as GetSetNumber, then delegates to the
            // set-number overload.
            var s = System.IO.Path.GetExtension(System.IO.Path.GetFileNameWithoutExtension(sMasterFile)).Remove(0,1);
         
            var x = GetObmenoDiffs(Convert.ToInt32(s));
            return x;
        }

        public string[] GetObmenoDiffs(int iSetNumber)
        {
            // Searches BaseMachinePath only, so the instance must have been built from a path in
            // the same directory as the diffs.
            var x = System.IO.Directory.GetFiles(BaseMachinePath, GenerateDiffFileMask(iSetNumber));
            Array.Sort(x, new BackupDateComparer());

            return x;
        }

        [Obsolete]
        public string[] GetObmenoMasters(int iSetNumber)
        {
            var x = System.IO.Directory.GetFiles(BaseMachinePath, GenerateMasterFileMask(iSetNumber));
            Array.Sort(x, new BackupDateComparer());

            return x;
        }
        [Obsolete]
        public string[] GetObmenoMasters()
        {
            // The '??' set wildcard matches any two-character set number, so all masters for this
            // label are returned.
            var x = System.IO.Directory.GetFiles(BaseMachinePath, GenerateMasterFileMask());
            Array.Sort(x, new BackupDateComparer());

            return x;
        }

        public string[] GetObmenoXVAs()
        {
            var x = System.IO.Directory.GetFiles(BaseMachinePath, GenerateXVAFileMask());
            Array.Sort(x, new BackupDateComparer());
            return x;
        }
        

        private static string DateStamp()
        {
            // The invariant culture keeps month names the same on every machine ("Dec", where some
            // runtimes' en-AU gives "Dec."), so they parse back with the same culture.
            return System.DateTime.Now.ToString(ObmenoFileInfo.DATE_FORMAT, CultureInfo.InvariantCulture);
        }

        public static string GenerateSnapshotName(string sMachineLabel)
        {
            return (sMachineLabel + BaseObmenoFile.FILENAME_SPLITTER + DateStamp());
        }

        public static string GenerateObmenoFileName(string sBackupLocation, string sMachineLabel)
        {
            var s = sMachineLabel + BaseObmenoFile.FILENAME_SPLITTER + DateStamp() + ObmenoStandardFile.XBACKUP_EXTENSION;
            s = System.IO.Path.Combine(sBackupLocation, s);
            return s;
        }

        public string GenerateMasterFileName(int iSetNumber)
        {
            string s;
            var label = iSetNumber.ToString("00");
            // FILE_EXTENSION has no leading dot, hence the literal '.' before it. Set 7 gives
            // '...<stamp>.07.xmaster', and set 123 keeps all three digits because '00' only pads.
            s = BaseMachineLabel + BaseObmenoFile.FILENAME_SPLITTER + DateStamp() + "." + label + "." + ObmenoMasterFile.FILE_EXTENSION;

            s = System.IO.Path.Combine(BaseMachinePath, s);
            return s;

        }

        public static string GenerateXVAFileName(string sBackupLocation, string sMachineLabel, bool bInMachineSubFolder)
        {
            var s = sMachineLabel + BaseObmenoFile.FILENAME_SPLITTER + DateStamp() + ObmenoStandardFile.XVA_EXTENSION;

            // The file goes into a folder named after the label, created here; CreateDirectory
            // does nothing if the folder already exists.
            if (bInMachineSubFolder)
            {
                var path = System.IO.Path.Combine(sBackupLocation, sMachineLabel);
                System.IO.Directory.CreateDirectory(path);
                s = System.IO.Path.Combine(path, s);
              
            }
            else
                s = System.IO.Path.Combine(sBackupLocation, s);


            return s;
        }

        /// <summary>
        /// ChangeExtension swaps the trailing PROCESSING_EXTENSION of ProcessingFile for the diff
        /// extension, then the XVA extension inside the name is replaced by the master's set
        /// segment. Example: with master set '.03', a processing file for
        /// 'vm&lt;sep&gt;&lt;stamp&gt;' plus XVA_EXTENSION becomes 'vm&lt;sep&gt;&lt;stamp&gt;.03'
        /// plus the diff extension.
        /// </summary>
        public string GenerateDiffFileName(string sMasterFile)
        {
            var ext = System.IO.Path.GetExtension(System.IO.Path.GetFileNameWithoutExtension(sMasterFile));
            var s = System.IO.Path.ChangeExtension(this.ProcessingFile, ObmenoDiffFile.FILE_EXTENSION);
            s = s.Replace(ObmenoStandardFile.XVA_EXTENSION, ext);
            return s;
        }

        [Obsolete]
        public string GenerateMasterFileMask(int iSetNumber)
        {
            // Fills FILE_MASK with the label, '*' for any stamp and the two-digit set number, so
            // set 2 matches '<label><sep>*.02.xmaster'.
            var s = String.Format(ObmenoMasterFile.FILE_MASK,BaseMachineLabel, "*" ,iSetNumber.ToString("00"));

            return s;

        }

        [Obsolete]
        public string GenerateMasterFileMask()
        {
            var s = String.Format(ObmenoMasterFile.FILE_MASK, BaseMachineLabel, "*", "??");

            return s;

        }

        public string GenerateXVAFileMask()
        {
            var x =  BaseMachineLabel + BaseObmenoFile.FILENAME_SPLITTER + "*" + ObmenoStandardFile.XVA_EXTENSION;
            return x;
        }

        public string GenerateObmenoFileMask()
        {
            // Path.GetExtension returns only the last extension of ObmenoFile, so with stacked
            // extensions only the final one goes into the mask.
            var x = BaseMachineLabel + BaseObmenoFile.FILENAME_SPLITTER + "*" + System.IO.Path.GetExtension( ObmenoFile);
            return x;
        }

        public  string GenerateDiffFileMask(int iSetNumber)
        {
            var s = String.Format(ObmenoDiffFile.FILE_MASK, BaseMachineLabel, "*", iSetNumber.ToString("00"));
            return s;
        }


        public static bool IsLegacyGZipFormat(string fileName)
        {
            // Both sides are lower-cased before EndsWith, so the check ignores case.
            return fileName.ToLower().EndsWith(ObmenoFileInfo.GZIP_EXTENSION.ToLower());
        }

        public static bool IsCompressedFormat(string fileName)
        {
            // Counts the legacy gzip ending or the xbackup ending as compressed; a plain XVA name
            // is not.
            return ObmenoFileInfo.IsLegacyGZipFormat(fileName) || fileName.ToLower().EndsWith(ObmenoStandardFile.XBACKUP_EXTENSION.ToLower());
        }

        /// <summary>
        /// Chooses the artifact type from the name's ending, checking standard, master, diff and
        /// the two TruDiff types in that order, so the first match wins. Unlike the compression
        /// checks, these comparisons are case-sensitive, and an unrecognised ending returns null.
        /// </summary>
        public static IObmenoArtifactProperties GetObmenoArtifactProperties(string name, string fullPath)
        {
            if (name.EndsWith(ObmenoStandardFile.XVA_EXTENSION) || name.EndsWith(ObmenoStandardFile.XBACKUP_EXTENSION))
            {
                return new ObmenoStandardFile(fullPath);
            }
            else if (name.EndsWith(ObmenoMasterFile.FILE_EXTENSION))
            {
                return new ObmenoMasterFile(fullPath);
            }
            else if (name.EndsWith(ObmenoDiffFile.FILE_EXTENSION))
            {
                return new ObmenoDiffFile(fullPath);
            }
            else if (name.EndsWith(TruDiffMasterFile.FILE_EXTENSION))
            {
                return new TruDiffMasterFile(fullPath);
            }
            else if (name.EndsWith(TruDiffDeltaFile.FILE_EXTENSION))
            {
                return new TruDiffDeltaFile(fullPath);
            }

            return null;
        }

        /// <summary>
        ///   Order of value is important 1 = Zip, 2 = GZip, 3 = ZStd
        /// </summary>
        public enum CompressionTypeEnum
        {
           None,
           Zip,
           GZip,
           ZStd,
           /// <summary>
           /// Zip-prefixed members come only from GetCompressionType, when the first entry inside a
           /// zip has its own recognised header.
           /// </summary>
           ZipGZip,
           ZipZStd,
           ZipZip
        }

    }


}
