using System.Collections;

namespace C1.Util.Localization
{
	/// <summary>
	/// Looks up the localized text of a message, property description or category in the tables
	/// that StringTables fills for the current culture.
	/// </summary>
	internal static class C1Localizer
	{
		static readonly Hashtable _desc = new Hashtable(), _cat = new Hashtable(), _str = new Hashtable(), _forms = new Hashtable();

		static C1Localizer()
		{
			StringTables.InitTables(_desc, _cat, _str, _forms);
		}

		// A message without a translation is shown as it is.
		internal static string GetString(string key)
		{
			return _str[key] as string ?? key;
		}

		// null when there is no translation; the attributes then keep their own text.
		internal static string GetStringDescription(string key)
		{
			return _desc[key] as string;
		}

		internal static string GetStringCategory(string key)
		{
			return _cat[key] as string;
		}
	}
}
