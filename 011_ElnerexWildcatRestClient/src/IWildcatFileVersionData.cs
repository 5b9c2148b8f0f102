/*
 * One stored version of a file: its id, number, description, the user who created it and the
 * creation date.
 */
using System;

namespace Elnerex.Wildcat.RestClient
{
	public interface IWildcatFileVersionData
	{
        string VersionId { get; }
        string VersionNumber { get; }
        string VersionDescription { get; }
		string VersionCreatedBy { get; }
        DateTime VersionCreatedDate { get; }
	}
}
