/*
 * Extends the shared record fields with a content URL and checkout state: whether, when, by whom.
 */
using System;

namespace Elnerex.Wildcat.RestClient
{
	internal interface IWildcatFileData : IWildcatRecord
	{
		string ContentUrl { get; }
		bool CheckedOut { get; }
		DateTime CheckedOutDate { get; }
		string CheckedOutBy { get; }
	}
}
