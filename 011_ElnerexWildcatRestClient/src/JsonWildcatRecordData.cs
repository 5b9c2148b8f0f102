/*
 * Holds the fields shared by file and folder records as deserialized from JSON, and exposes them
 * as read-only IWildcatRecord properties. Time stamps are kept as raw longs and converted through
 * JsonUtilities.ConvertTimeDate on every read, so no DateTime is stored.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace Elnerex.Wildcat.RestClient
{
  [DataContract]
  internal class JsonWildcatRecordData : IWildcatRecord
  {
    [DataMember]
    string id;

    [DataMember]
    string parentId;

    [DataMember]
    string accountRefId;

    [DataMember]
    string parentPath;

    [DataMember]
    string name;

    /// <summary>
    /// Raw numeric time stamps; CreatedDate and ModifiedDate convert them each time they are read.
    /// </summary>
    [DataMember]
    long createdDate;

    [DataMember]
    long modifiedDate;

    [DataMember]
    public string createdBy;

    [DataMember]
    string modifiedBy;

    [DataMember]
    List<string> permissions;

    [DataMember]
    List<string> veto;

    [DataMember]
    bool softDeleted;

    #region IWildcatRecord Members

    public string Id
    {
      get { return id; }
    }

    public string ParentId
    {
      get { return parentId; }
    }

    public string AccountRefId
    {
      get { return accountRefId; }
    }

    /// <summary>
    /// Returns the parent path field, which does not include this record's own name.
    /// </summary>
    public string Path
    {
      get { return parentPath; }
    }

    public string Name
    {
      get { return name; }
    }

    public DateTime CreatedDate
    {
      get { return JsonUtilities.ConvertTimeDate (createdDate); }
    }

    public DateTime ModifiedDate
    {
      get { return JsonUtilities.ConvertTimeDate (modifiedDate); }
    }

    public string CreatedBy
    {
      get { return createdBy; }
    }

    public string ModifiedBy
    {
      get { return modifiedBy; }
    }

    public List<string> Permissions
    {
      get { return permissions; }
    }

    public bool SoftDeleted
    {
      get { return softDeleted; }
    }

    public List<string> Veto
    {
      get
      {
        // Created empty on first read when the response had no veto entry, so callers can
        // enumerate Veto without a null check; Permissions has no such fallback and may be null.
        if (veto == null)
        {
          veto = new List<string>();
        }
        return veto;
      }
    }
    #endregion
  }
}
