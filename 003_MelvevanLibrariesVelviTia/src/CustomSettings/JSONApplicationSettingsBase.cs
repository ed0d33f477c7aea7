/*
 * Saves a subclass's public settings as indented JSON in a per-user or machine-wide config file,
 * and loads them back. Load<T> takes the application name from the entry assembly's product
 * attribute and gets the path from GetSettingsFile. It then converts a legacy XML file,
 * deserializes a JSON file, or creates a fresh instance when no file exists. Finally it records
 * the name, scope and path on the result. Save reuses that recorded path unless another is passed,
 * so a path-less Save only writes for instances that came from Load.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using Melvevan.Libraries.VelviTia.Extensions;
using Melvevan.Libraries.VelviTia.Serialization;
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;

namespace Melvevan.Libraries.VelviTia.CustomSettings;

/// <summary>
/// Provides static settings
/// </summary>
public abstract class JSONApplicationSettingsBase
{
	string _applicationName;
	bool _perUser;
	/// <summary>
	/// Set by Load; Save falls back to it when called without a path, and it stays null on
	/// instances not created through Load.
	/// </summary>
	string _settingsFile;

	/// <summary>
	/// Save settings to the notified files
	/// </summary>
	public void Save(string settingsFile = null)
	{
		InternalSave(this, settingsFile);
	}

	/// <summary>
	/// Get the current settings file
	/// </summary>
	public string CurrentSettingsFile
	{
		get { return _settingsFile; }
	}

	/// <summary>
	/// Get the Users settings file for application
	/// </summary>
	/// <param name="applicationName"></param>
	/// <returns></returns>
	public static string GetUserSettingsFile(string applicationName = null)
	{
		applicationName = applicationName ?? DefaultApplicationName;

		return GetSettingsFile(true, applicationName);
	}

	/// <summary>
	/// Get the common settings file for application
	/// </summary>
	/// <param name="applicationName"></param>
	/// <returns></returns>
	public static string GetCommonSettingsFile(string applicationName = null)
	{
		applicationName = applicationName ?? DefaultApplicationName;

		return GetSettingsFile(false, applicationName);
	}

	static string GetSettingsFile(bool perUser, string applicationName)
	{
		var ret = "";

		if (perUser)
		{
			ret = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
			ret = Path.Combine(ret, DefaultCompanyName);
			ret = Path.Combine(ret, applicationName);
			ret = Path.Combine(ret, "user.config");
		}
		else
		{
			ret = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
			ret = Path.Combine(ret, DefaultCompanyName);
			ret = Path.Combine(ret, applicationName);
			ret = Path.Combine(ret, applicationName + ".config");
		}

		return ret;
	}

	/// <summary>
	/// If the entry assembly has no product attribute, the cast yields null and reading Product
	/// throws.
	/// </summary>
	private static string DefaultApplicationName
	{
		get
		{
			return ((AssemblyProductAttribute)Attribute.GetCustomAttribute(Assembly.GetEntryAssembly(), typeof(AssemblyProductAttribute), false)).Product;
		}
	}

	/// <summary>
	/// The company comes from the assembly that calls this getter, which is GetSettingsFile in this
	/// class, while the product name comes from the entry assembly.
	/// </summary>
	private static string DefaultCompanyName
	{
		get
		{
			return ((AssemblyCompanyAttribute)Attribute.GetCustomAttribute(Assembly.GetCallingAssembly(), typeof(AssemblyCompanyAttribute), false)).Company;
		}
	}

	public static T Load<T>(string applicationName = null, bool perUser = true, string settingsFile = null) where T : JSONApplicationSettingsBase
	{
		T ret = default;

		applicationName = applicationName ?? DefaultApplicationName;
		// An explicit settingsFile wins; otherwise the name and the perUser flag choose the path.
		settingsFile = settingsFile ?? GetSettingsFile(perUser, applicationName);

		if (File.Exists(settingsFile))
		{
			var contents = File.ReadAllText(settingsFile);

			// A file that starts with an XML declaration is treated as the legacy format. Each
			// Settings element under DocumentElement supplies a Name and a SerializedValue, and
			// these are applied to the matching property through SetProperty.
			if (contents.StartsWith("<?xml"))
			{
				// This is a legacy settings file so convert it
				ret = Activator.CreateInstance<T>();

				// transpose the old settings out of the xml to json settings
				var doc = XDocument.Parse(contents);
				var nodes = doc.Element("DocumentElement").Elements("Settings");

				foreach (var node in nodes)
				{
					var name = node.Element("Name").Value;
					var value = node.Element("SerializedValue").Value;

					ret.SetProperty(name, value, true);
				}
			}
			else
			{
				// Any other content is parsed as JSON into T.
				ret = JsonConvert.DeserializeObject<T>(contents);
			}
		}
		else
		{
			// With no file yet, the instance keeps the defaults from T's parameterless
			// constructor.
			ret = Activator.CreateInstance<T>();
		}

		// These are assigned after deserialization, so file contents cannot override them, and
		// Save knows where to write.
		ret._applicationName = applicationName;
		ret._perUser = perUser;
		ret._settingsFile = settingsFile;

		return ret;
	}

	/// <summary>
	/// Creates the folder, serializes only writable properties with indentation, deletes any
	/// existing file, and writes UTF-8 without a byte-order mark. When no path is known at all, it
	/// returns without writing.
	/// </summary>
	private static void InternalSave(JSONApplicationSettingsBase settingsObject, string settingsFile = null)
	{
		settingsFile = settingsFile ?? settingsObject._settingsFile;

		if (settingsFile != null)
		{
			Directory.CreateDirectory(Path.GetDirectoryName(settingsFile));

			var serializationSettings = new JsonSerializerSettings
			{
				ContractResolver = new WritablePropertiesOnlyResolver(), 
				Formatting = Formatting.Indented
			};

			var contents = JsonConvert.SerializeObject(settingsObject, serializationSettings);

			if (File.Exists(settingsFile))
				File.Delete(settingsFile);

			File.WriteAllText(settingsFile, contents, new System.Text.UTF8Encoding(false));
		}
	}
}

/// <summary>
/// Drops read-only properties such as CurrentSettingsFile, so they never reach the settings file.
/// </summary>
class WritablePropertiesOnlyResolver : DefaultContractResolver
{
	protected override IList<JsonProperty> CreateProperties(Type type, MemberSerialization memberSerialization)
	{
		IList<JsonProperty> props = base.CreateProperties(type, memberSerialization);
		return props.Where(p => p.Writable).ToList();
	}
}
