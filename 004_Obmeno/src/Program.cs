using System;
using System.Collections.Generic;
using System.Configuration;
using System.Linq;
using System.Windows.Forms;
using DiscUtils.Complete;
using Melvevan.Libraries.VelviTia.ApplicationFeedback;
using Melvevan.Libraries.VelviTia.UI;
using CommonLicensing.Lib;
using Obmeno.APIInteraction;
using Obmeno.Core;
using Obmeno.Core.Settings;

namespace Obmeno
{
    static class Program
    {
        public static string LogFile { get; private set; }

        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            // Handlers are attached first so that errors during startup are logged too.
            AppDomain.CurrentDomain.ProcessExit += CurrentDomain_ProcessExit;
            AppDomain.CurrentDomain.UnhandledException += CurrentDomain_UnhandledException;
            Application.ThreadException += Application_ThreadException;

            // Runs before the main form is created, so logging, licensing and settings are ready
            // when the form loads; any failure is routed to HandleError and the form still opens.
            PerformStartupActions();

            Application.EnableVisualStyles();

            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new frmObmeno());
        }

        private static void Application_ThreadException(object sender, System.Threading.ThreadExceptionEventArgs e)
        {
            Logging.LogError("Unhandled Thread Exception", e.Exception);
            ExceptionHelper.HandleError(e.Exception, allowContinue: true);
        }

        private static void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            Logging.LogError("Unhandled Exception", (Exception) e.ExceptionObject);
            ExceptionHelper.HandleError((Exception)e.ExceptionObject, allowContinue: true);
        }

        private static void CurrentDomain_ProcessExit(object sender, EventArgs e)
        {
            // Trimming and clearing must run before Save so the written settings never carry the
            // extra recent paths or the obsolete collections.
            HandleBeforeSaveSettings();

            ObmenoCoreSettings.Instance.Save();
            // The screens' own settings (My.Settings of the VB screens), saved on exit as the VB
            // application framework did. Mono writes a setting again only when it is assigned, so the
            // lists that the wizards change in place (the recent paths) are assigned back first.
            var settings = My.MySettings.Default;
            settings.StorageLocations = settings.StorageLocations;
            settings.PreviousCIFSPaths = settings.PreviousCIFSPaths;
            settings.PreviousNFSPaths = settings.PreviousNFSPaths;
            settings.PreviousMountPaths = settings.PreviousMountPaths;
            settings.Save();
            Logging.LogInfo("Application Shutdown Complete");
        }

        private static void HandleBeforeSaveSettings()
        {
            // Clear old Obsolete Collections stored in Obmeno.Core.Settings.ObmenoCoreSettings that may have formed before the Obsolete Flag was added
            // as they will prevent the Settings Controller from saving Datasets we now want to Obsolete
            // Prevents the Locations List Entries from duplicating on every Save Event
            ObmenoCoreSettings.ClearObsoleteCollections();

            // Cleans up the 'Recent' Dropdowns
            CleanCollection(ObmenoCoreSettings.Instance.StorageLocations);
            CleanCollection(ObmenoCoreSettings.Instance.PreviousCIFSPaths);
            CleanCollection(ObmenoCoreSettings.Instance.PreviousMountPaths);
            CleanCollection(ObmenoCoreSettings.Instance.PreviousNFSPaths);
        }

        private static void PerformStartupActions()
        {
            try
            {
                Obmeno.Core.Globals.ConfigureLogging("logging.config", string.Equals(ConfigurationManager.AppSettings["SeqLogging"], "true", StringComparison.OrdinalIgnoreCase));

                SetupHelper.SetupComplete();

                LicensingManager.GetDeviceGUIDMethod = Melvevan.Libraries.VelviTia.UI.Globals.GetWindowsGUIDMethod;  

                // Settings are moved before they are converted, so ConvertOldSettings works on
                // settings at their current location.
                ObmenoCoreSettings.MoveSettings();
                ObmenoCoreSettings.ConvertOldSettings();

                try
                {
                    string apiUrl = ConfigurationManager.AppSettings["ObmenoAPIUrl"];
                    // Wait gives up after 10 seconds (10000 ms; the Math.Min clamp only matters
                    // for spans above uint.MaxValue ms) and returns false without throwing, so a
                    // slow API leaves startup to continue silently; only a faulted InitAsync
                    // reaches the catch and its dialog.
                    ObmenoAPIConnection.Instance.InitAsync(apiUrl).Wait((int)Math.Min(uint.MaxValue, new TimeSpan(0, 0, 10).TotalMilliseconds));
                }
                catch (Exception ex)
                {
                    DialogProxy.ShowOK("Obmeno API failure", "Connection Error", "You will not be able to run Jobs until the Obmeno API is running as a Service, see Settings for more.", MessageBoxIcon.Error);
                }


                // Filled in only when empty, so a value already saved in settings is never
                // overwritten.
                if (string.IsNullOrEmpty(ObmenoCoreSettings.Instance.ProductCode))
                    ObmenoCoreSettings.Instance.ProductCode = LegacyLicensingHelper.ProductCode;

                if (string.IsNullOrEmpty(ObmenoCoreSettings.Instance.LicensingURL))
                    ObmenoCoreSettings.Instance.LicensingURL = Settings.LICENSE_SERVER_URL;                

                // This upgrades older Saved Locations that did not have Guid assigned
                foreach (SavedLocation savedLoc in ObmenoCoreSettings.Instance.SavedLocations)
                {
                    // Entries saved before Ids existed carry null or "0"; each gets its own Guid
                    // so entries can be told apart, and entries that already have an Id are left
                    // unchanged.
                    if (savedLoc.Id == null || savedLoc.Id == "0")
                        savedLoc.Id = Guid.NewGuid().ToString();
                }

                // This upgrades older Saved Servers that did not have Guid assigned
                foreach (SavedServer savedLoc in ObmenoCoreSettings.Instance.SavedServers)
                {
                    if (savedLoc.Id == null || savedLoc.Id == "0")
                        savedLoc.Id = Guid.NewGuid().ToString();
                }

                // Set Error Handler
                ExceptionHelper.CustomErrorHandler += (s, args) => DialogProxy.ShowError(args.E);
            }
            catch (Exception e)
            {
                ExceptionHelper.HandleError(e, allowContinue: true);
            }
            finally
            {
                Logging.LogInfo("Application Start Up Complete");
            }
        }

        private static void CleanCollection(List<string> lst)
        {
            // Keeps only the last 10 entries by dropping from the front, so with 13 paths the
            // first 3 are removed; this assumes new paths are appended to the end.
            while (lst.Count > 10)
                lst.RemoveAt(0);
        }
    }
}
