using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;

#pragma warning disable IDE0063 // Use simple 'using' statement

namespace Obmeno.Core.ObmenoFiles
{
    /// <summary>
    /// This is a simple class for organizing data about processing a backup .xva or .obmeno file 
    /// </summary>
    public class ObmenoStandardFile : BaseObmenoFile, Obmeno.Core.Artifacts.IObmenoArtifactProperties
    {
        /// <summary>
        /// Dates are written and read with this format, so it must contain no FILENAME_SPLITTER
        /// character or parsing would cut the date apart.
        /// </summary>
        public const string LEGACY_DATE_FORMAT = "yyyy-MMM-dd-HH-mm";

        /// <summary>
        /// The FILE_MASK used to determine group files that may belong to the .xva or .obmeno
        /// </summary>
        public static readonly string FILE_MASK = "{0}" + FILENAME_SPLITTER + "{1}.{2}";
        public const string XBACKUP_EXTENSION = ".obmeno";
        public const string XVA_EXTENSION = ".xva";
        
        /// <summary>
        /// Holds the extension with its leading dot, as Path.GetExtension returns it; the public
        /// constructor may leave it null.
        /// </summary>
        protected string _sExt = null;
        
        /// <summary>
        /// Creates updateFile associated with XenServer xva backups
        /// </summary>
        /// <param name="sPath"></param>
        /// <param name="sVMName"></param>
        /// <param name="dtBackupDate"></param>
        /// <returns></returns>
        public static ObmenoStandardFile CreateXVAFile( string sPath, string sVMName, DateTime dtBackupDate)
        {
            return new ObmenoStandardFile(ObmenoStandardFile.XVA_EXTENSION, sPath, sVMName, dtBackupDate);
        }

        /// <summary>
        /// Creates updateFile associated with ObmenoService obmeno backups
        /// </summary>
        /// <param name="sPath"></param>
        /// <param name="sVMName"></param>
        /// <param name="dtBackupDate"></param>
        /// <returns></returns>
        public static ObmenoStandardFile CreateObmenoFile( string sPath, string sVMName, DateTime dtBackupDate)
        {
            return new ObmenoStandardFile(ObmenoStandardFile.XBACKUP_EXTENSION, sPath, sVMName, dtBackupDate);
        }


        /// <summary>
        /// Creates new updateFile info
        /// </summary>
        /// <param name="sExt"></param>
        /// <param name="sPath"></param>
        /// <param name="sVMName"></param>
        /// <param name="dtBackupDate"></param>
        public ObmenoStandardFile(string sExt, string sPath, string sVMName, DateTime dtBackupDate)
        {
            _sExt = sExt;
            _sPath = sPath;
            _sVMName = sVMName;
            _dtBackupDate = dtBackupDate;
        }

        /// <summary>
        /// Creates updateFile from passed full file name
        /// </summary>
        /// <param name="sFullFileName"></param>
        public ObmenoStandardFile(string sFullFileName)
        {
            /* Tease fields out of given updateFile info */
            string[] arrParts = System.IO.Path.GetFileNameWithoutExtension(sFullFileName).Split(FILENAME_SPLITTER.ToCharArray());
            _sExt = System.IO.Path.GetExtension(sFullFileName);
            _sPath = System.IO.Path.GetDirectoryName(sFullFileName);
            // The VM name is the text before the last splitter and only the last piece is read
            // as the date, so a VM name may itself contain the splitter.
            string sBaseName = System.IO.Path.GetFileNameWithoutExtension(sFullFileName);
            _sVMName = arrParts.Length > 1 ? sBaseName.Substring(0, sBaseName.LastIndexOfAny(FILENAME_SPLITTER.ToCharArray())) : arrParts[0];

            /* Check if datestring is in new expected format or old; 
             * if old pull creation time frm updateFile */
            if( arrParts.Length > 1 )
                _dtBackupDate = BaseObmenoFile.StringToDate(arrParts[arrParts.Length - 1], ObmenoStandardFile.LEGACY_DATE_FORMAT);
            else
            {
                // A name without a splitter has no date, so the date comes from the file system
                // and depends on the file existing there.
                FileInfo infoFile = new FileInfo(sFullFileName);
                _dtBackupDate = infoFile.CreationTime;
            }
        }

        /// <summary>
        /// Gets a human readable name showing the VM
        /// </summary>
        public override string DisplayName
        {
            get
            {
                return _sVMName;
            }
        }

        /// <summary>
        /// Gets extension associated with updateFile
        /// </summary>
        public override string Extension
        {
            get
            {
                return _sExt;
            }
        }

        /// <summary>
        /// Gets the FILE_MASK used to determine group files that may belong to the .xva or .obmeno
        /// </summary>
        public override string Mask
        {
            get
            {
                return ObmenoStandardFile.FILE_MASK;
            }
        }

        /// <summary>
        /// Gets user readable description of what the updateFile information describes
        /// </summary>
        public override string FileType
        {
            get
            {
                return "Backup";
            }
        }

        /// <summary>
        /// Gets full updateFile name (path not included) that is in VMNAME_yyyy-MMM-dd-HH-mm format
        /// </summary>
        public override string FileName
        {
            get
            {
                // Rebuilt from the fields rather than the parsed name, e.g. "web", 2012-03-01
                // 01:23:45 and ".xva" give web, splitter, "2012-Mar-01-01-23.xva"; seconds are
                // dropped, and a null extension leaves a trailing dot.
                return string.Format( ObmenoStandardFile.FILE_MASK, this.VirtualMachineName
                    , BaseObmenoFile.DateToString(_dtBackupDate, ObmenoStandardFile.LEGACY_DATE_FORMAT)
                    , (_sExt ?? string.Empty).TrimStart('.'));
            }
        }

        /// <summary>
        /// Retrieves list of all files matching this xva or xackups expectation of included files 
        /// ordered by backup date
        /// </summary>
        /// <param name="sPath">Path to check</param>
        /// <param name="sVMName">The virtual machine name</param>
        /// <returns></returns>
        public static string[] GetSiblingsInOrder( string sPath, string sVMName)
        {
            return BaseGetSiblingsInOrder(sPath, ObmenoStandardFile.SiblingMask(sVMName), new ObmenoStandardFile.FileNameComparer());
        }

        /// <summary>
        /// Generates the search mask to use for files that are part of the same Virtual Machine 
        /// (e.g. my_vm_2012-Mar-01-01-23-together-with-others.xva)
        /// </summary>
        /// <param name="sVMName">The virtual machine name</param>
        /// <returns>The file mask</returns>
        public static string SiblingMask( string sVMName)
        {
            // For "web" this gives web, splitter, "*.*", which also matches a VM whose name starts
            // with "web" followed by the splitter.
            return string.Format( ObmenoStandardFile.FILE_MASK, sVMName, "*", "*");
        }


        /// <summary>
        /// Orders by the date parsed from each name, not by text, so months sort in calendar order;
        /// names with equal dates compare as equal.
        /// </summary>
        private class FileNameComparer : IComparer<string>
        {
            /// <summary>
            /// Custom comparer assumes a dot file extension and a backup filename in the form of 
            /// 'vmName_yyyy-MMM-dd-HH-mm.xva' or 'vmName_yyyy-MMM-dd-HH-mm.obmeno'
            /// </summary>
            /// <param name="x"></param>
            /// <param name="y"></param>
            /// <returns></returns>
            public int Compare(string x, string y)
            {
                DateTime  xBackupDate = GetBackupDate(x);
                DateTime  yBackupDate = GetBackupDate(y);
                return xBackupDate.CompareTo(yBackupDate);
            }
        }

        /// <summary>
        /// Determines vmname from given full path updateFile. Assumes file has trailing _yyyy-MMM-dd-HH-mm 
        /// in the filename right before the extenstion
        /// </summary>
        /// <param name="sFile">The full updateFile path (C:\temp\my_vm_2012-Mar-01-01-23.obmeno) or updateFile name only</param>
        /// <returns>the virtual machine name</returns>
        public static string GetVirtualMachineName( string sFile)
        {
            string sRet  = null;
            
            /* Tease fields out of given updateFile info */
            string[] arrParts = System.IO.Path.GetFileNameWithoutExtension(sFile).Split(FILENAME_SPLITTER.ToCharArray());
            // Split always returns at least one element, so a name without the splitter is
            // returned whole.
            if( arrParts.Count() > 0 )
                sRet = arrParts.First();
            
            return sRet;
        }
        
        
        /// <summary>
        /// Determines backup date from given full path updateFile. Assumes file has trailing _yyyy-MMM-dd-HH-mm 
        /// in the filename right before the extenstion
        /// </summary>
        /// <param name="sFile">The full updateFile path (C:\temp\my_vm_2012-Mar-01-01-23.obmeno) or updateFile name only</param>
        /// <returns>the date or DateTime.MinValue if a visible date isn't found</returns>
        public static DateTime GetBackupDate( string sFile)
        {
            DateTime dtRet  = DateTime.MinValue;
            
            /* Tease fields out of given updateFile info */
            string[] arrParts = System.IO.Path.GetFileNameWithoutExtension(sFile).Split(FILENAME_SPLITTER.ToCharArray());
            // The date is taken from the last piece, so a VM name that contains the splitter still
            // yields its date; without a splitter the whole name is passed to StringToDate.
            if( arrParts.Count() > 0 )
                dtRet = BaseObmenoFile.StringToDate( arrParts.Last(), ObmenoStandardFile.LEGACY_DATE_FORMAT );
            
            return dtRet;
        }
    }
}
