#pragma warning disable 1591

using System;
using System.Collections;

namespace C1.Util.Localization
{
	/// <summary>
	/// Resolves the description through the localizer on first read, using the key as lookup. If no
	/// localized text is found, it keeps the key, or the description passed to the two-argument
	/// constructor.
	/// </summary>
	[AttributeUsage((AttributeTargets.Assembly |
					 AttributeTargets.Module |
					 AttributeTargets.Class |
					 AttributeTargets.Struct  |
					 AttributeTargets.Enum |
					 AttributeTargets.Constructor |
					 AttributeTargets.Method |
					 AttributeTargets.Property |
					 AttributeTargets.Field |
					 AttributeTargets.Event |
					 AttributeTargets.Interface |
					 AttributeTargets.Parameter |
					 AttributeTargets.Delegate |
					 AttributeTargets.ReturnValue ))]
	internal class C1DescriptionAttribute : System.ComponentModel.DescriptionAttribute
	{
		private string _key = null;
		public C1DescriptionAttribute(string key)
		{
			_key = key;
			base.DescriptionValue = key;
		}
		public C1DescriptionAttribute(string key, string description)
		{
			_key = key;
			base.DescriptionValue = description;
		}
		public override string Description
		{
			get
			{
				if (_key != null)
				{
					string locDescr = C1Localizer.GetStringDescription(_key);
					if (locDescr != null)
					{
						base.DescriptionValue = locDescr;
					}
					// Cleared even when the lookup returned null, so the localizer is queried at
					// most once per attribute instance.
					_key = null;
				}
				return base.Description;
			}
		}
	}

	[AttributeUsage((AttributeTargets.Assembly |
		AttributeTargets.Module |
		AttributeTargets.Class |
		AttributeTargets.Struct |
		AttributeTargets.Enum |
		AttributeTargets.Constructor |
		AttributeTargets.Method |
		AttributeTargets.Property |
		AttributeTargets.Field |
		AttributeTargets.Event |
		AttributeTargets.Interface |
		AttributeTargets.Parameter |
		AttributeTargets.Delegate |
		AttributeTargets.ReturnValue))]
	internal class C1CategoryAttribute : System.ComponentModel.CategoryAttribute
	{
		private string _value = null;
		public C1CategoryAttribute(string name)
			: base(name)
		{

		}
		/// <summary>
		/// The first call caches its result in _value, so later calls return it without another
		/// lookup. If the localizer has no entry, the category name itself is used and cached.
		/// </summary>
		protected override string GetLocalizedString(string value)
		{
			if (_value != null)
			{
				return _value;
			}

			_value = C1Localizer.GetStringCategory(value);
			if (_value == null)
			{
				_value = value;
			}

			return _value;
		}
	}


	/// <summary>
	/// The class declaration responsible for encapsulating the localization tables.
	/// </summary>
	internal class StringTables
	{
		/// <summary>
		/// Initializes the tables.
		/// </summary>
		/// <param name="htDesc">The hashtable to store the property descriptions.</param>
		/// <param name="htCat">The hashtable to store the property categories.</param>
		/// <param name="htGetStr">The hashtable to store the retrieval strings.</param>
		/// <param name="htForms">The hashtable to store the form text.</param>
		internal static void InitTables(System.Collections.Hashtable htDesc, System.Collections.Hashtable htCat,
			System.Collections.Hashtable htGetStr, System.Collections.Hashtable htForms)
		{
			// The culture name has the "language-region" form, for example "ja-JP", which the
			// overload below tests by prefix.
			InitTables(htDesc, htCat, htGetStr, htForms, System.Globalization.CultureInfo.CurrentCulture.Name);
		}

		/// <summary>
		/// Initializes the tables with the specified locale.
		/// </summary>
		/// <param name="htDesc">The hashtable to store the property descriptions.</param>
		/// <param name="htCat">The hashtable to store the property categories.</param>
		/// <param name="htGetStr">The hashtable to store the retrieval strings.</param>
		/// <param name="htForms">The hashtable to store the form text.</param>
		/// <param name="locale">The locale to InitTables as specified by it's string.</param>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
		internal static void InitTables(System.Collections.Hashtable htDesc, System.Collections.Hashtable htCat,
			System.Collections.Hashtable htGetStr, System.Collections.Hashtable htForms, string locale)
		{
			// Only locale names starting with "ja" add entries, and only to the retrieval-string
			// table, keyed by the English message text. Hashtable.Add throws on a duplicate key,
			// so calling this twice with the same table fails.
			if (locale.StartsWith("ja"))
			{
				htGetStr.Add(@"About C1XLBook...", @"C1XLBookのバージョン情報...");
				htGetStr.Add(@"Cannot save empty book (need at least one sheet).", @"空のブックを保存することはできません（少なくとも1つのシートが必要です）。");
				htGetStr.Add(@"Can't seek to end of stream.", @"ストリームの末尾をシークすることができません。");
				htGetStr.Add(@"Can't set stream length.", @"ストリームの長さを設定できません。");
				htGetStr.Add(@"Failed to create storage file.", @"ストレージファイルの作成に失敗しました。");
				htGetStr.Add(@"Failed to create stream.", @"ストリームの作成に失敗しました。");
				htGetStr.Add(@"Failed to open storage file.", @"ストレージファイルのオープンに失敗しました。");
				htGetStr.Add(@"Invalid File Format.", @"ファイルフォーマットが無効です。");
				htGetStr.Add(@"Invalid paramter in XLSheet ctor ('book' must be non-null).", @"XLSheet コンストラクタ内の引数が無効です（'book' は null 以外でなければなりません）。");
				htGetStr.Add(@"Invalid paramter in XLStyle ctor ('book' must be non-null).", @"XLStyle コンストラクタ内の引数が無効です（'book' は null 以外でなければなりません）。");
				htGetStr.Add(@"Maximum number of columns exceeded (256).", @"列の最大数が 256 を超えました。");
				htGetStr.Add(@"Maximum number of rows exceeded (65536).", @"行の最大数が 65536 を超えました。");
				htGetStr.Add(@"Sheet does not belong to this book.", @"シートがブック内に存在しません。");
				htGetStr.Add(@"Sheet is already in the book.", @"シートは既にブック内に存在します。");
				htGetStr.Add(@"Sheet names must be unique.", @"シート名は一意でなければなりません。");
				htGetStr.Add(@"This sheet name is already in use.", @"このシート名は既に使われています。");
			}					
		}
	}
}

#pragma warning restore 1591
