/*
 * Holds a contact's id, names and primary e-mail, copied once from any IWildcatContact.
 */
namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents a contact of the user.
  /// </summary>
  public class WildcatContact : IWildcatContact
  {
    /// <summary>
    /// The four values are read at construction, so later changes to contactData do not show here;
    /// a null contactData throws NullReferenceException.
    /// </summary>
    public WildcatContact(IWildcatContact contactData)
    {
      ContactRefId = contactData.ContactRefId;
      FirstName = contactData.FirstName;
      LastName = contactData.LastName;
      PrimaryEmailAddress = contactData.PrimaryEmailAddress;
    }

    public string ContactRefId { get; internal set; }

    public string FirstName { get; internal set; }

    public string LastName { get; internal set; }

    public string PrimaryEmailAddress { get; internal set; }
  }
}
