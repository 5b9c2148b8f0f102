using System;
using System.Runtime.Serialization;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Defines the class that represents the files stored in the clound service.
  /// </summary>
  [DataContract]
  public class WildcatFile : WildcatRecord
  {
    #region Constructors
    /// <summary>
    /// Initializes a new instance of the <see cref="WildcatFile"/> class.
    /// </summary>
    public WildcatFile ()
    { }

    internal WildcatFile (IWildcatFileData fileData)
      : base (fileData)
    {
      ContentUrl = fileData.ContentUrl;
      CheckedOut = fileData.CheckedOut;
      CheckedOutDate = fileData.CheckedOutDate;
      CheckedOutBy = fileData.CheckedOutBy;
    }
    #endregion

    #region Public Properties
    /// <summary>
    /// Gets the location of the content associated with the file.
    /// </summary>
    [DataMember]
    public string ContentUrl
    {
      get;
      set;
    }

    /// <summary>
    /// Gets whether the file is checked out.
    /// </summary>
    [DataMember]
    public bool CheckedOut
    {
      get;
      set;
    }

    /// <summary>
    /// Gets the date that the file was checked out.
    /// </summary>
    [DataMember]
    public DateTime CheckedOutDate
    {
      get;
      set;
    }

    /// <summary>
    /// Gets the cloud service identifier of the user who checked out the file.
    /// </summary>
    [DataMember]
    public string CheckedOutBy
    {
      get;
      set;
    }
    #endregion
  }
}
