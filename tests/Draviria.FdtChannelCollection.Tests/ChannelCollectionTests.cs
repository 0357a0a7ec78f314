using System.Collections.Generic;
using Draviria.FdtChannelCollection;
using Jigfdt.Fdt100;
using Xunit;

public class ChannelCollectionTests
{
	class Channel : IFdtChannel
	{
		public string GetChannelParameters(string parameterPath, string protocolId) { return null; }
		public string GetChannelPath() { return null; }
		public bool SetChannelParameters(string parameterPath, string protocolId, string xmlDocument) { return false; }
	}

	static readonly Channel first = new Channel(), second = new Channel();

	static IFdtChannelCollection Collection()
	{
		return new ChannelCollection { first, second };
	}

	[Fact]
	public void GetItemTakesOneBasedInt32()
	{
		object index = 2;
		Assert.Same(second, Collection().get_Item(ref index));
	}

	[Fact]
	public void GetItemGivesNullForNonInt32Index()
	{
		object index = "1";
		Assert.Null(Collection().get_Item(ref index));
	}

	[Fact]
	public void EnumeratesChannelsInOrder()
	{
		var seen = new List<object>();
		foreach (object channel in Collection())
			seen.Add(channel);
		Assert.Equal(new object[] { first, second }, seen);
	}
}
