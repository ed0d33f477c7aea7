/*
 * Sends this machine's job list as a JSON "landscape" report to a configured HTTP endpoint. It
 * also reads back stored reports from a "landscapes" folder. Stored files are named
 * "{org}-{machine}.json", the same form as LandscapeReport.Key, which lets LoadLandscapeData
 * filter them with wildcards. The sending and reading paths share no state apart from the settings
 * and the folder path.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Threading.Tasks;
using Obmeno.Core.Jobs;
using Newtonsoft.Json;
using System.IO;
using System.Net.Http;
using System.Net.Http.Headers;
using Obmeno.Core.Jobs.Legacy;
using Melvevan.Libraries.VelviTia.ApplicationFeedback;

namespace Obmeno.Core.Landscape
{
	public static class LandscapeManager
	{
		public const string LANDSCAPE_JOB_FILE = "{0}-{1}.json";

		/// <summary>
		/// Does nothing and returns false when no LandscapeAddress is configured. Otherwise it
		/// posts the indented JSON and returns whether the response status was a success code.
		/// There is no try/catch here, so a failure of the request itself propagates to the caller.
		/// </summary>
		public static async Task<bool> SendLandscapeReportAsync()
		{

			bool ret = false;

			if (!string.IsNullOrEmpty(Globals.Settings.LandscapeAddress))
			{
				LandscapeReport landscapeReport = new LandscapeReport();

				landscapeReport.Generated = DateTime.Now;
				landscapeReport.Jobs = JobManager.GetJobs();

				landscapeReport.Organization = Globals.Settings.LandscapeOrganization;
				landscapeReport.Machine = Environment.MachineName;
				landscapeReport.OperatingSystem = Environment.OSVersion.ToString();


				var jsonData = JsonConvert.SerializeObject(landscapeReport, Newtonsoft.Json.Formatting.Indented);

				using (var httpClient = new HttpClient())
				{
					httpClient.BaseAddress = new Uri(string.Format("http{0}://{1}:{2}", Globals.Settings.LandscapeSSL ? "s" : "", Globals.Settings.LandscapeAddress, Globals.Settings.LandscapePort));
					httpClient.DefaultRequestHeaders.Accept.Add(new MediaTypeWithQualityHeaderValue("application/json"));

					using (var response = await httpClient.PostAsync("/api/landscape", new StringContent(jsonData, Encoding.UTF8, "application/json")))
					{

						using (HttpContent content = response.Content)
						{
							string result = await content.ReadAsStringAsync();
							ret = response.IsSuccessStatusCode;

							if (ret)
								Melvevan.Libraries.VelviTia.ApplicationFeedback.Logging.LogInfo("A Landscape Report was sent to " + Globals.Settings.LandscapeAddress);
							else
								Melvevan.Libraries.VelviTia.ApplicationFeedback.Logging.LogError("Failed to send Landscape Report to " + Globals.Settings.LandscapeAddress + "\n\n" + response.ReasonPhrase);
						}
					}
				}
			}
			return ret;
		}



		/// <summary>
		/// Returns the file names without ".json" for every file in the folder and its subfolders.
		/// A missing folder gives an empty list.
		/// </summary>
		public static List<string> GetLandscapeMachines()
		{
			List<string> ret = new List<string>();
			string folder = LandscapePath();
			if (!System.IO.Directory.Exists(folder))
				return ret;

			string[] files = System.IO.Directory.GetFiles(folder, "*.json", SearchOption.AllDirectories);
			foreach (string file in files)
			{
				string sID = Path.GetFileNameWithoutExtension(file);
				ret.Add(sID);
			}
			return ret;
		}

		/// <summary>
		/// Looks only directly inside LandscapePath for key + ".json". It returns null when that
		/// file does not exist.
		/// </summary>
		public static LandscapeReport GetLandscapeData(string key)
		{
			LandscapeReport ret = null;
			string filePath = Path.Combine(LandscapePath(), key + ".json");
			if (File.Exists(filePath))
			{
				string fileData = File.ReadAllText(filePath);
				ret = JsonConvert.DeserializeObject<LandscapeReport>(fileData);

			}
			return ret;
		}

		/// <summary>
		/// Loads the stored Landscape reports matching the given organization and machine
		/// </summary>
		/// <returns>A list of the matching Landscape reports</returns>
		public static List<LandscapeReport> LoadLandscapeData(string org = "*", string machine = "*")
		{
			List<LandscapeReport> ret = new List<LandscapeReport>();

			string folder = LandscapePath();
			// Creating the folder first keeps Directory.GetFiles from throwing when the folder is
			// absent. A fresh folder just yields no reports.
			System.IO.Directory.CreateDirectory(folder);
			// The defaults give the pattern "*-*.json". org "A" with the default machine gives
			// "A-*.json", which matches every machine of that organization.
			string[] files = System.IO.Directory.GetFiles(folder, string.Format(LANDSCAPE_JOB_FILE, org, machine), SearchOption.AllDirectories);
			foreach (string file in files)
			{
				string sID = Path.GetFileNameWithoutExtension(file);
				string fileData = File.ReadAllText(file);


				LandscapeReport landscapeReport = JsonConvert.DeserializeObject<LandscapeReport>(fileData);

				ret.Add(landscapeReport);
			}
			return ret;
		}

		/// <summary>
		/// Returns the data path the landscapes are stored
		/// </summary>
		public static string LandscapePath()
		{
			return Path.Combine(JobManager.BaseAppPath, "landscapes");
		}

	}

	public class LandscapeReport
	{
		public LandscapeReport()
		{

		}
		public List<ObmenoJob> Jobs { get; set; }
		public string Organization { get; set; }
		public string Machine { get; set; }
		public string OperatingSystem { get; set; }
		public DateTime Generated { get; set; }
		/// <summary>
		/// Organization "Org" and Machine "PC1" give Key "Org-PC1", the stored file's base name,
		/// and DisplayName "PC1 [Org]".
		/// </summary>
		public string Key
		{
			get
			{
				return Organization + "-" + Machine;
			}
		}

		public string DisplayName
		{
			get
			{
				return Machine + " [" + Organization + "]";
			}
		}

	}

}
