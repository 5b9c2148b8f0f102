using System.Runtime.Serialization;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Defines the data type that represents folders.
  /// </summary>
  [DataContract]
  public class WildcatFolder : WildcatRecord
  {
    #region Constructors
    /// <summary>
    /// Initializes a new instance of the <see cref="WildcatFolder"/> class.
    /// </summary>
    public WildcatFolder ()
    { }

    internal WildcatFolder (IWildcatFolderData folderData)
      : base (folderData)
    {
      FileCount = folderData.FileCount;
      SubFolderCount = folderData.SubFolderCount;
    }
    #endregion

    #region Public Properties
    /// <summary>
    /// Gets the number of File assets underneath this folder.
    /// </summary>
    [DataMember]
    public int FileCount
    {
      get;
      set;
    }

    /// <summary>
    /// Gets the number of sub-Folders underneath this folder.
    /// </summary>
    [DataMember]
    public int SubFolderCount
    {
      get;
      set;
    }
    #endregion
  }
}
