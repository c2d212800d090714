/*
 * Declares three internal one-method interfaces for support-info strings and the calling assembly,
 * and a license-kind enum whose members carry explicit numbers from 0 to 7.
 */
using System.Reflection;

namespace C1.Win
{
	internal interface IC1CompactSupportInfo
	{
		void UpdateSupportInfo(string info);
	}

	internal interface IC1LibrarySupport
	{
		Assembly GetCallingAssembly();
	}

	internal interface IC1RuntimeSupport
	{
		string GetRuntimeSupportInfo();
	}

	internal enum LicenseSubtype
	{
		Beta				= 0,
		Evaluation			= 1,
		Product				= 2,
		Studio				= 3,
		StudioEnterprise	= 4,
		HostProduct			= 5,
		Internal			= 6,
		GCLicense			= 7,
	}
}
