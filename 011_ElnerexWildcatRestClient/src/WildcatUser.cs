using System.Linq;
using System.Runtime.Serialization;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Defines the type that represents basic user information.
  /// </summary>
  [DataContract]
  public class WildcatUser
  {
    #region Constructors

    /// <summary>
    /// Initializes a new instance of the <see cref="WildcatUser"/> class. DataContract serializer requires
    /// this constructor.
    /// </summary>
    public WildcatUser ()
    { }

    /// <summary>
    /// Initializes a new instance of the <see cref="WildcatUser"/> class from the specified user data.
    /// </summary>
    public WildcatUser (IWildcatUserData userData)
    {
      UserRefId = userData.UserRefId;
      EmailAddress = userData.EmailAddress;
      DisplayName = userData.DisplayName;
      FirstName = userData.FirstName;
      LastName = userData.LastName;
      UserStatus = userData.UserStatus;
    }

    #endregion

    #region Public Properties

    /// <summary>
    /// Gets the display name of the user.
    /// </summary>
    [DataMember] public string DisplayName { get; set; }

    /// <summary>
    /// Gets the email address of the user.
    /// </summary>
    [DataMember] public string EmailAddress { get; set; }

    /// <summary>
    /// Gets the cloud service identifier.
    /// </summary>
    [DataMember] public string UserRefId { get; set; }

    /// <summary>
    /// Gets the first name of the user.
    /// </summary>
    [DataMember] public string FirstName { get; set; }

    /// <summary>
    /// Gets the last name of the user.
    /// </summary>
    [DataMember] public string LastName { get; set; }

    /// <summary>
    /// Gets the user's status whether the account is disabled, local_provisional, local_provisional_expired,
    /// active, inactive, suspended, or pending
    /// </summary>
    [DataMember] public string UserStatus { get; set; }

    #endregion
  }
}
