using System;
using System.ComponentModel;
using System.Reflection;
using System.Windows.Forms;

namespace C1.Win
{
	/// <summary>
	/// Licence support called by ProviderInfo. No licence key and no key checking data ship with
	/// this build, so no key is ever taken as a full licence: without one the library runs in the
	/// evaluation state.
	/// </summary>
	internal static class Util
	{
		// Gives the key saved for the type by a licensed build of the application, else the
		// evaluation key.
		internal static License InternalGetLicense(Assembly assembly, LicenseContext context, Type type, object instance)
		{
			string key = null;
			if (context != null && context.UsageMode == LicenseUsageMode.Runtime)
				key = context.GetSavedLicenseKey(type, null);
			return new C1License(key ?? LicInfoStrings.EvalLicenseKey);
		}

		internal static bool DesignTime(Assembly assembly, LicenseContext context, C1ProductInfoAttribute prodInfo)
		{
			if (prodInfo != null && prodInfo.AlwaysDesignTime)
				return true;
			return context != null && context.UsageMode == LicenseUsageMode.Designtime;
		}

		// A key can only be verified against the maker's key checking data, which this build does
		// not hold: every key, the evaluation key included, gives an evaluation licence.
		internal static LicenseInfo InternalParseLicKey(string licenseKey, Assembly assembly, C1ProductInfoAttribute prodInfo, bool designTime)
		{
			LicenseInfo info = new LicenseInfo();
			info.Full = false;
			info.Subtype = LicenseSubtype.Evaluation;
			info.Name = LicInfoStrings.InternalCustomerName;
			return info;
		}

		internal static LicenseInfo InternalValidate(Type type, object instance)
		{
			License license;
			LicenseManager.IsValid(type, instance, out license);
			LicenseInfo info = ProviderInfo.ParseLicenseKey(license == null ? null : license.LicenseKey);
			if (license != null)
				license.Dispose();
			return info;
		}

		internal static void InternalShowAboutBox(object instance)
		{
			Type type = instance == null ? typeof(Util) : instance.GetType();
			LicenseInfo info = InternalValidate(type, instance);
			AssemblyName name = typeof(Util).Assembly.GetName();
			MessageBox.Show(String.Format("{0} {1}\n{2}: {3}", name.Name, name.Version,
				info.Full ? "Licensed" : "Not licensed", info.Subtype), type.Name);
		}
	}
}
