using System.Linq;
using Draviria.Integration;
using Xunit;

public partial class IntegrationTests
{
	/// <summary>
	/// A download cancelled in "Down Load Message" (013's ParameterSet cancels through IConfiguration) ends the transfer:
	/// the drive is no longer in progress, so the next Upload is not refused as "Upload In Progress".
	/// </summary>
	[Fact]
	public void CancelledDownloadOfOneRequestAParameterLeavesTheDriveFreeForAnUpload()
	{
		IDevice drive = AddDriveUnderTcp();
		// Download Changed of two parameters on a drive that takes one request a parameter, as
		// Configuration.DownloadParameters starts it (its requests left out), then Cancel.
		drive.NotifyDownloadStart(drive.AllParameters.Where(p => p.ValueWriteAccess).Take(2).ToList(), null);
		Assert.True(drive.IsInProgress);
		configuration.CancelUploadDownload(drive);
		Assert.False(drive.IsInProgress);
	}
}
