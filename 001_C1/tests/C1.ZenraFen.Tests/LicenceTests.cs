/*
 * Checks that ProviderInfo.Validate on a new C1XLBook, with no saved licence key, reports an
 * evaluation licence and not a full one.
 */
using C1.Win;
using Xunit;

namespace C1.ZenraFen.Tests
{
	public class LicenceTests
	{
		[Fact]
		public void WithoutAKeyTheBookRunsAsEvaluationNotLicensed()
		{
			LicenseInfo info = ProviderInfo.Validate(typeof(C1XLBook), new C1XLBook());
			Assert.False(info.Full);
			Assert.Equal(LicenseSubtype.Evaluation, info.Subtype);
		}
	}
}
