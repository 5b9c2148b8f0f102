/*
 * An account's reference id, name, description, type and owner email address.
 */
namespace Elnerex.Wildcat.RestClient
{
	public interface IWildcatAccountData
	{
	    string AccountRefId { get; }
	    string AccountName { get; }
	    string Description { get; }
	    string AccountType { get; }
	    string OwnerEmail { get; }
	}
}
