/*
 * Extends the shared record fields with counts of contained files and subfolders.
 */
namespace Elnerex.Wildcat.RestClient
{
	internal interface IWildcatFolderData : IWildcatRecord
	{
		int FileCount { get; }
		int SubFolderCount { get; }
	}
}
