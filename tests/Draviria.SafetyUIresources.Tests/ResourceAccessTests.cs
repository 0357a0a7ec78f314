using Draviria.SafetyUI.resources;
using Xunit;

public class ResourceAccessTests
{
	[Fact]
	public void KnownIdGivesItsTextAndUnknownGivesNull()
	{
		Assert.False(string.IsNullOrEmpty(ResourceAccess.GetMessageString("M001")));
		Assert.Null(ResourceAccess.GetMessageString("NoSuchId"));
	}
}
