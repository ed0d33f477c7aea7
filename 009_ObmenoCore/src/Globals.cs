using System;
using System.IO;
using Melvevan.Libraries.VelviTia.ApplicationFeedback;
using Obmeno.Core.Settings;

namespace Obmeno.Core
{
    public static class Globals
    {
        public const string ENC_KEY = "ENCRYPTION_KEY_PLACEHOLDER";

        /// <summary>
        /// The program's settings.
        /// </summary>
        public static ObmenoCoreSettings Settings => ObmenoCoreSettings.Instance;

        /// <summary>
        /// Sets up the program's log (Logging writes it under the company folder). The program
        /// logs to its file only: a config file beside the program and Seq are noted in the log.
        /// </summary>
        public static void ConfigureLogging(string configFile, bool useSeq)
        {
            Logging.CompanyName = "Melvevan";
            if (File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, configFile ?? "")))
                Logging.LogInfo("Logging config " + configFile + " is not read; the program logs to its file.");
            if (useSeq)
                Logging.LogWarn("Seq logging is not available; the program logs to its file.");
        }

        public static string GetXDeltaEXE()
        {
            if (Environment.OSVersion.Platform == PlatformID.Unix)
                return "/usr/bin/xdelta3";
            if (Environment.Is64BitOperatingSystem)
                return "xdelta3x64.exe";
            else
                return "xdelta3.exe";
        }
    }
}
