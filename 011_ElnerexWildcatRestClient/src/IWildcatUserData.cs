/*
 * A user's display name, email address, reference id, first and last names, and status.
 */
namespace Elnerex.Wildcat.RestClient
{
    public interface IWildcatUserData
    {
        string DisplayName { get; }
        string EmailAddress { get; }
        string UserRefId { get; }
        string FirstName { get; }
        string LastName { get; }
        string UserStatus { get; }
    }
}
