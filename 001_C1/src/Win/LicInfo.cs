/*
 * Describes the licensing of an assembly and carries out license checks for it. Assembly-level
 * attributes record product codes, GUIDs and support links. A License subclass records a key and,
 * optionally, an expired year and quarter. ProviderInfo is the LicenseProvider: it hands license
 * requests, key parsing, validation and the about box to Util, passing the executing assembly and
 * LicenseManager.CurrentContext. Before parsing a key, ParseLicenseKey reads this assembly's
 * product attribute to decide whether it is design time. A separate helper encodes a string
 * together with a control's size and position.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using System.ComponentModel;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Drawing;
using System.Drawing.Design;

using Microsoft;

namespace C1.Win
{
    /// <summary>
    /// Constant strings shared by the licensing code: key markers, config file names, registry
    /// names, identifier GUIDs, links and studio name fragments.
    /// </summary>
    internal class LicInfoStrings
    {
        internal const string EvalLicenseKey = "eval";
        internal const string InternalLicenseKey = "int";
        internal const string InternalCompanyName = "VelteNor LLC";
        internal const string InternalCustomerName = "(unknown)";
        internal const string DevEnvCfgFileName = "devenv.exe.config";
        internal const string WebMatrixCfgFileName = "webmatrix.exe.config";
        internal const string BdsCfgFileName = "bds.exe.config";
        internal const string EnterpriseGUID = "724E8A91-AF12-4a3b-9AEB-EF89612E692E";
        internal const string EntLicRegValueName = "1";
        internal const string ProductSupportSuffix = "?subject=";
        internal const string LicenseRegKey = "Licenses";
        internal const string urlHome = "http://www.veltenor.example/default.aspx";
        internal const string urlUpdates = "http://www.veltenor.example/Download.aspx?DownloadCode=1";
        internal const string urlNewsgroup = "http://www.veltenor.example/pages.aspx?pagesid=52";
        internal const string urlWebStore = "http://www.store.yahoo.com/veltenor-llc/";
        internal const string urlResellers = "http://www.veltenor.example/resellers.aspx?ResellerCode=1";
        internal const string urlContactUs = "http://www.veltenor.example/pages.aspx?pagesID=31";
        internal const string urlSupportOptions = "http://www.veltenor.example/Support.aspx?SupportCode=1";
        internal const string urlRegister = "http://www.veltenor.example/userpage/DesktopDefault.aspx?tabindex=0&tabsubindex=2&tabid=9";
        internal const string urlPurchase = "http://www.veltenor.example/pages.aspx?pagesid=60";
        internal const string urlEULA = "http://www.veltenor.example/userpage/DesktopDefault.aspx?tabindex=0&tabsubindex=3&tabid=9";

        internal const string dotNET_StudioGUID = "21B11D57-9478-420e-A2B2-4C6AAEF98E46";
        internal const string ASPdotNET_StudioGUID = "08F7D405-7096-4b5f-A288-F749B8C83E6A";
        internal const string Mobile_StudioGUID = "5C114645-719C-4545-891F-1DE9152952A4";
        internal const string StudioNameFindWhat = ".NET";
        internal const string ASPStudioName = "ASP.NET";
        internal const string MobileStudioName = "Mobile Devices";
    }

    /// <summary>
    /// At most one per assembly; ParseLicenseKey looks it up with Attribute.GetCustomAttribute on
    /// the executing assembly and hands it to Util.DesignTime.
    /// </summary>
    [AttributeUsage(AttributeTargets.Assembly, Inherited = false, AllowMultiple = false)]
    internal class C1ProductInfoAttribute : Attribute
    {
        private string _productCode;
        private string _productGUID;
        /// <summary>
        /// Stays false unless the three-argument constructor sets it.
        /// </summary>
        private bool _alwaysDesignTime = false;

        public C1ProductInfoAttribute(
            string productCode,
            string productGUID)
        {
            _productCode = productCode;
            _productGUID = productGUID;
        }

        public C1ProductInfoAttribute(
            string productCode,
            string productGUID,
            bool alwaysDesignTime) : this(productCode, productGUID)
        {
            _alwaysDesignTime = alwaysDesignTime;
        }

        internal string ProductCode { get { return _productCode; } }
        internal string ProductGUID { get { return _productGUID; } }
        internal bool AlwaysDesignTime { get { return _alwaysDesignTime; } }
    }

    [AttributeUsage(AttributeTargets.Assembly, Inherited = false, AllowMultiple = false)]
    internal class C1StudioKeyAttribute : Attribute
    {
        private string _studioGUID;

        public C1StudioKeyAttribute(
            string studioGUID)
        {
            _studioGUID = studioGUID;
        }

        internal string StudioGUID { get { return _studioGUID; } }
    }

    [AttributeUsage(AttributeTargets.Assembly, Inherited = false, AllowMultiple = false)]
    internal class C1RuntimeUtilityAttribute : Attribute
    {
        public C1RuntimeUtilityAttribute()
        {
        }
    }

    /// <summary>
    /// AllowMultiple is true, so an assembly can declare several code/GUID pairs.
    /// </summary>
    [AttributeUsage(AttributeTargets.Assembly, Inherited = false, AllowMultiple = true)]
    internal class C1ProductExtraCodeAttribute : Attribute
    {
        private string _code;
        private string _guid;

        public C1ProductExtraCodeAttribute(
            string code,
            string guid)
        {
            _code = code;
            _guid = guid;
        }

        internal string Code { get { return _code; } }
        internal string GUID { get { return _guid; } }
    }

    [AttributeUsage(AttributeTargets.Assembly, Inherited = false, AllowMultiple = false)]
    internal class C1ProductSupportAttribute : Attribute
    {
        private string _supportURL;
        private string _newsgroupURL;
        private string _updatesURL;

        /// <summary>
        /// Null arguments are stored as empty strings, so the three URL properties never return
        /// null.
        /// </summary>
        public C1ProductSupportAttribute(
            string supportURL,
            string newsgroupURL,
            string updatesURL)
        {
            if (supportURL != null)
                _supportURL = supportURL;
            else
                _supportURL = "";
            
            if (newsgroupURL != null)
                _newsgroupURL = newsgroupURL;
            else
                _newsgroupURL = "";

            if (updatesURL != null)
                _updatesURL = updatesURL;
            else
                _updatesURL = "";
        }

        internal string SupportURL { get { return _supportURL; } }
        internal string NewsgroupURL { get { return _newsgroupURL; } }
        internal string UpdatesURL { get { return _updatesURL; } }
    }

    internal class C1License : License
    {
        private string _licenseKey;
		private int _year;
		private int _quarter;
		private bool _expired = false;

        /// <summary>
        /// Year and Quarter stay 0 and Expired stays false with this constructor.
        /// </summary>
        internal C1License(string licenseKey)
        {
            _licenseKey = licenseKey;
        }

        /// <summary>
        /// This constructor always sets Expired, so an expired license is the only kind whose Year
        /// and Quarter are filled in.
        /// </summary>
        internal C1License(string licenseKey, int year, int quarter)
        {
            _licenseKey = licenseKey;
			_year = year;
			_quarter = quarter;
			_expired = true;
        }

        /// <summary>
        /// Holds no resources, so there is nothing to release.
        /// </summary>
        public override void Dispose() { }

        public override string LicenseKey
        {
            get { return _licenseKey; }
        }
        
        public bool Expired
		{
			get { return _expired; }
		}

		public int Year
		{
			get { return _year; }
		}

		public int Quarter
		{
			get { return _quarter; }
		}
    }

    /// <summary>
    /// Plain result holder with public fields; Year and Quarter stay 0 and Full stays false until
    /// the parsing code sets them.
    /// </summary>
    internal sealed class LicenseInfo
    {
        public bool Full = false;
        public bool Expired;
        public string Name;
        public string Company;
        public int Year = 0;
        public int Quarter = 0;
        public LicenseSubtype Subtype;
        public bool HostedInIE = false;
        public bool IsWebApplication = false;
    }

    internal class ProviderInfo : LicenseProvider
    {
        /// <summary>
        /// The executing assembly, LicenseManager.CurrentContext, type and instance go to
        /// Util.InternalGetLicense, and its result is returned as is.
        /// </summary>
        public override License GetLicense(
            LicenseContext context,
            Type type,
            object instance,
            bool allowExceptions)
        {
            return Util.InternalGetLicense
                (Assembly.GetExecutingAssembly(),
                LicenseManager.CurrentContext,
                type,
                instance);
        }

        internal static LicenseInfo ParseLicenseKey(string licenseKey)
        {
            Assembly thisAssembly = Assembly.GetExecutingAssembly();
            C1ProductInfoAttribute prodInfo =
                (C1ProductInfoAttribute)Attribute.GetCustomAttribute(thisAssembly,
                typeof(C1ProductInfoAttribute));
            // Design time must be known before parsing because it is an argument to
            // InternalParseLicKey.
            bool designTime = Util.DesignTime(thisAssembly,
                LicenseManager.CurrentContext, prodInfo);
            LicenseInfo licInfo = Util.InternalParseLicKey(licenseKey, thisAssembly, null, designTime);
            // Overwrites whatever the parse set: true only when not at design time and
            // GetEntryAssembly returns null, as it does when the process was started by unmanaged
            // code, for example a web server host.
            licInfo.IsWebApplication = !designTime && Assembly.GetEntryAssembly() == null;
            return licInfo;
        }


        internal static LicenseInfo Validate(
            Type type,
            object instance)
        {
            // Checking is done entirely by Util.InternalValidate, and its LicenseInfo is returned
            // unchanged.
            return Util.InternalValidate(type, instance);
        }

        internal static void ShowAboutBox(
            object instance)
        {
            // Util.InternalShowAboutBox receives the instance as given.
            Util.InternalShowAboutBox(instance);
        }

        // mix string with control size and location
        internal static string ChangeString(string s, Control c)
        {
            // A null string or a null control gives an empty string instead of an exception.
            if (s == null || c == null)
                return "";
            // Packs Height, Y, Width and X into one long, shifting by 256 at each step. For
            // example, Height 1, Y 2, Width 3 and X 4 give ((1*256+2)*256+3)*256+4 = 16909060 =
            // 0x01020304. Values above 255 are not masked, so they spill into the neighbouring
            // field.
            long n = c.Size.Height;
            n = n * 256 + c.Location.Y;
            n = n * 256 + c.Size.Width;
            n = n * 256 + c.Location.X;
            byte[] n0 = new byte[8];
            // Splits the low 32 bits into eight 4-bit values, lowest first; 0x01020304 gives
            // 4,0,3,0,2,0,1,0.
            for (int i = 0; i < 8; i++)
            {
                n0[i] = (byte)(n & 15);
                n /= 16;
            }
            // Each character becomes two bytes, low byte then high byte. Each byte is XORed with
            // the 4-bit value at its output position mod 8, so the pattern repeats every four
            // characters. The result is Base64 of 2 * s.Length bytes, and changing the control's
            // size or location changes the output.
            byte[] b0 = new byte[s.Length * 2];
            int k = 0;
            for (int i = 0; i < s.Length; i++)
            {
                b0[k] = (byte)((s[i] & 0xff) ^ n0[k % 8]);
                k++;
                b0[k] = (byte)((s[i] >> 8) ^ n0[k % 8]);
                k++;
            }
            return Convert.ToBase64String(b0);
        }
    }
}
