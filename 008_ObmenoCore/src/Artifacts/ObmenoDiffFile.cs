/*
 * Represents a legacy differential file named "<vm>#<date>.<set>.xdiff". The constructor splits a
 * path back into the machine name, the legacy-format date and the set number. FileName rebuilds
 * the name from those three fields.
 */
using System;
using Ionic.Zip;
using System.IO;

namespace Obmeno.Core.Artifacts
{
    public class ObmenoDiffFile : BaseObmenoFile
    {
        internal static string LEGACY_DATE_FORMAT { get; } = "yyyy-MMM-dd-HH-mm";
        internal static string FILE_EXTENSION { get; } = "xdiff";
        /// <summary>
        /// For example, VM "web" with set 3 gives "web#&lt;date&gt;.03.xdiff".
        /// </summary>
        internal static string FILE_MASK { get; } = "{0}" + FILENAME_SPLITTER + "{1}.{2}." + FILE_EXTENSION;

        private readonly int _iSetNo;

        public ObmenoDiffFile(string sFullFileName)
        {
            // After the extension is removed, splitting on "#" leaves the machine name in parts[0]
            // and "<date>.<set>" in parts[1]. A name without "#" fails on parts[1].
            string[] parts = System.IO.Path.GetFileNameWithoutExtension(sFullFileName).Split(FILENAME_SPLITTER.ToCharArray());

            _sPath = System.IO.Path.GetDirectoryName(sFullFileName);
            _sVMName = parts[0];
            var NameParts = parts[1].Split(".".ToCharArray());
            // The "MMM" month name is the reason StringToDate's current-culture fallback matters.
            // An unparsable date becomes MinValue.
            _dtBackupDate = StringToDate(NameParts[0], LEGACY_DATE_FORMAT);
            // A non-numeric set segment makes Convert.ToInt32 throw FormatException.
            _iSetNo = Convert.ToInt32(NameParts[1]);
        }

        /// <summary>
        /// SetId pads to three digits but FileName pads to two, so set 7 shows "007" in DisplayName
        /// and "07" in the file name.
        /// </summary>
        public string SetId => _iSetNo.ToString("000");
 
        public override string DisplayName => $"{VirtualMachineName} [{SetId}]";
        public override string Extension => FILE_EXTENSION;
        public override string FileType => "Diff";
        public override string Mask => FILE_MASK;
        public override string FileName => string.Format(FILE_MASK, VirtualMachineName, DateToString(_dtBackupDate, LEGACY_DATE_FORMAT), _iSetNo.ToString("00"));
    }
}
