/*
 * An access-control entry for one user: reference id, role, invitation status, email and name.
 */
namespace Elnerex.Wildcat.RestClient
{
	public interface IWildcatUserAclData : IWildcatAclData
	{
		string UserRefId { get; }
		string AccountRole { get; }
		string InvitationStatus { get; }
    	string EmailAddress { get; }
    	string FirstName { get; }
    	string LastName { get; }
	}
}
