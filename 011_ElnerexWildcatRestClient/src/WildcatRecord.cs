using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Defines the base class of the records (files and folders) stored in the cloud service.
  /// </summary>
  [DataContract]
  public class WildcatRecord : IWildcatRecord
  {
    #region Constructors
    /// <summary>
    /// Initializes a new instance of the <see cref="WildcatRecord"/> class.
    /// </summary>
    public WildcatRecord ()
    { }

    internal WildcatRecord (IWildcatRecord recordData)
    {
      Id = recordData.Id;
      ParentId = recordData.ParentId;
      AccountRefId = recordData.AccountRefId;
      Path = recordData.Path;
      Name = recordData.Name;
      CreatedBy = recordData.CreatedBy;
      ModifiedBy = recordData.ModifiedBy;
      SoftDeleted = recordData.SoftDeleted;
      CreatedDate = recordData.CreatedDate;
      ModifiedDate = recordData.ModifiedDate;
      Permissions = recordData.Permissions;
      Veto = recordData.Veto;
    }
    #endregion

    #region Public Properties
    [DataMember] public string Id { get; set; }

    [DataMember] public string ParentId { get; set; }

    [DataMember] public string AccountRefId { get; set; }

    /// <summary>
    /// Gets the path of the parent folder.
    /// </summary>
    [DataMember] public string Path { get; set; }

    [DataMember] public string Name { get; set; }

    [DataMember] public string CreatedBy { get; set; }

    [DataMember] public string ModifiedBy { get; set; }

    /// <summary>
    /// Gets whether the record is deleted and can still be undeleted.
    /// </summary>
    [DataMember] public bool SoftDeleted { get; set; }

    [DataMember] public DateTime CreatedDate { get; set; }

    [DataMember] public DateTime ModifiedDate { get; set; }

    [DataMember] public List<string> Permissions { get; set; }

    [DataMember] public List<string> Veto { get; set; }
    #endregion
  }
}
