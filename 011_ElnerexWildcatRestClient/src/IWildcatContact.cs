/*
 * A contact's reference id, first and last names, and primary email address.
 */
namespace Elnerex.Wildcat.RestClient
{
    public interface IWildcatContact
    {
        string ContactRefId { get; }
        string FirstName { get; }
        string LastName { get; }
        string PrimaryEmailAddress { get; }
    }
}
