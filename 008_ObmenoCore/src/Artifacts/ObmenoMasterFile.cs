/*
 * Parses a master backup file name into its directory, VM name, backup date and set number, and
 * renders those parts back through the shared mask and display properties.
 */
using System;
using System.Data.SqlTypes;
using Obmeno.Core.Properties;
using System.IO;

namespace Obmeno.Core.Artifacts
{
    public class ObmenoMasterFile : BaseObmenoFile
    {

        #region constants
        internal static string LEGACY_DATE_FORMAT { get; } = "yyyy-MMM-dd-HH-mm";
        internal static string FILE_EXTENSION { get; } = "xmaster";
        /// <summary>
        /// The placeholders are label, stamp and set number; the literal dots keep the set as an
        /// inner extension that GetSetNumber and the ObmenoFileInfo masks read back.
        /// </summary>
        internal static string FILE_MASK { get; } = "{0}" + BaseObmenoFile.FILENAME_SPLITTER + "{1}." + "{2}." + FILE_EXTENSION;
        #endregion constants

        private readonly int _iSetNo;

        #region constructor
        /// <summary>
        /// GetFileNameWithoutExtension removes the trailing xmaster extension. The second splitter
        /// part is then split on '.', so 'stamp.03' yields the date text and set 3. A name with no
        /// splitter or no '.' segment throws IndexOutOfRangeException.
        /// </summary>
        public ObmenoMasterFile(string sFullFileName)
        {

            string[] parts = System.IO.Path.GetFileNameWithoutExtension(sFullFileName).Split(BaseObmenoFile.FILENAME_SPLITTER.ToCharArray());
            _sPath = System.IO.Path.GetDirectoryName(sFullFileName);
            _sVMName = parts[0];
            string[] dateparts = parts[1].Split(".".ToCharArray());
            _dtBackupDate = BaseObmenoFile.StringToDate(dateparts[0], LEGACY_DATE_FORMAT);
          
            _iSetNo = Convert.ToInt32(dateparts[1]);
        }

        #endregion constructor

        #region properties

        public override string DisplayName
        {
            // Pads the set number to three digits, so set 3 shows as the VM name followed by '
            // [003]'.
            get { return (VirtualMachineName + " [" + _iSetNo.ToString("000") + "]"); }
        }
        public override string Extension
        {
            get { return ObmenoMasterFile.FILE_EXTENSION; }
        }
        public override string Mask
        {
            get { return ObmenoMasterFile.FILE_MASK; }
        }

        public override string FileType
        {
            get { return "Master"; }
        }

        public override string FileName
        {
            // FileName pads the set number to two digits, matching the name produced
            // with the two-digit format.
            get { return string.Format(ObmenoMasterFile.FILE_MASK, VirtualMachineName, BaseObmenoFile.DateToString(_dtBackupDate, ObmenoMasterFile.LEGACY_DATE_FORMAT), _iSetNo.ToString("00")); }
        }
        #endregion properties
    }


}
