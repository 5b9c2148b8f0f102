/*
 * Extends the user fields with invitation status, account role, membership status and user type
 * for one account.
 */
using System.Runtime.Serialization.Json;

namespace Elnerex.Wildcat.RestClient
{
	public interface IWildcatAccountUserData: IWildcatUserData
	{
		string InvitationStatus { get; }
		string AccountRole { get; }
		string AccountUserStatus { get; }
		string UserType { get; }
	}
}
