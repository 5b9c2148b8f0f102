using System.Linq;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents the type that derives from the <see cref="WildcatUser"/> class and represents a user account that has
  /// been shared with another user.
  /// </summary>
  public class WildcatAccountUser : WildcatUser
  {
    #region Constructors
    /// <summary>
    /// Initializes a new instance of the <see cref="WildcatAccountUser"/> class.
    /// </summary>
    public WildcatAccountUser (IWildcatAccountUserData userData) : base (userData)
    {
      InvitationStatus = userData.InvitationStatus;
      AccountRole = userData.AccountRole;
      AccountUserStatus = userData.AccountUserStatus;
      UserType = userData.UserType;
    }
    #endregion

    #region Public Properties
    /// <summary>
    /// Gets the user's invitation status.
    /// </summary>
    public string InvitationStatus
    {
      get;
      internal set;
    }

    /// <summary>
    /// Gets the user's account role which can be account_administration, account_read_write, or read_write.
    /// </summary>
    public string AccountRole
    {
      get;
      internal set;
    }

    /// <summary>
    /// Gets the user's account status.
    /// </summary>
    public string AccountUserStatus
    {
      get;
      internal set;
    }

    /// <summary>
    /// Gets the user type, human or bot.
    /// </summary>
    public string UserType
    {
      get;
      internal set;
    }
    #endregion
  }
}
