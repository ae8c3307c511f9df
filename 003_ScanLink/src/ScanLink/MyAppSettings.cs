using System;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Xml.Linq;

namespace ScanLink
{
	/// <summary>
	/// The program's settings, kept as appSettings in cynenia.exe.config in the application's
	/// folder (TechConsole's WIPETSL deletes that file to reset them). URL and TODurl point at the
	/// cynenia and TOD services.
	/// </summary>
	internal class MyAppSettings
	{
		public string UserName = "";
		public Global.LanguageCodes LanguageCode = Global.LanguageCodes.ENGLISH;
		public string Location = "";
		public bool SuperUser;
		public bool DeleteULD;
		public bool Inbound;
		public string TODKey = "";
		public bool Commissioned;
		public bool Security;
		public bool GPRSEnabled;
		public bool SmartEnabled;
		public DateTime LastCheckForUpdate;
		public string URL = "http://localhost:8731/cynenia";
		public string TODurl = "http://localhost:8731/tod";

		private static MyAppSettings defaultInstance;

		private static string FileName
		{
			get { return NorleRio.FileUtil.ApplicationPath() + "cynenia.exe.config"; }
		}

		public static MyAppSettings Default
		{
			get
			{
				if (defaultInstance == null)
				{
					defaultInstance = new MyAppSettings();
					if (File.Exists(FileName))
						foreach (XElement setting in XElement.Load(FileName).Element("appSettings").Elements("add"))
						{
							FieldInfo field = typeof(MyAppSettings).GetField((string)setting.Attribute("key"));
							string value = (string)setting.Attribute("value");
							field.SetValue(defaultInstance, field.FieldType.IsEnum ? Enum.Parse(field.FieldType, value) :
								Convert.ChangeType(value, field.FieldType, CultureInfo.InvariantCulture));
						}
				}
				return defaultInstance;
			}
		}

		public void Save()
		{
			XElement settings = new XElement("appSettings");
			foreach (FieldInfo field in typeof(MyAppSettings).GetFields())
				settings.Add(new XElement("add", new XAttribute("key", field.Name),
					new XAttribute("value", Convert.ToString(field.GetValue(this), CultureInfo.InvariantCulture))));
			new XElement("configuration", settings).Save(FileName);
		}
	}
}
