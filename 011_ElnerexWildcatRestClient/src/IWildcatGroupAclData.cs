/*
 * An access-control entry tied to a group, identified by its group name.
 */
namespace Elnerex.Wildcat.RestClient
{
	public interface IWildcatGroupAclData : IWildcatAclData
	{
    	string AclGroupName { get; }
	}
}
