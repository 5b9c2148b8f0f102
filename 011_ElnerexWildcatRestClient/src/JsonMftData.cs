/*
 * Single JSON shape for catalogue items that may be either a category or a map.
 * DataContractJsonSerializer fills the private fields, and the object serves as both item
 * interfaces. The itemType string picks which typed view it returns. The MftCategory and MftMap
 * constructors copy these getters into their own objects. Dates arrive as millisecond counts and
 * are converted on each read.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace Elnerex.Wildcat.RestClient
{
 
  [DataContract]
  class JsonMftData : IMftCategoryData, IMftMapData
  {
    [DataMember]
    private string itemRef;

    [DataMember]
    private string parentCategoryItemRef;

    [DataMember]
    private string name;

    [DataMember]
    private string itemType;

    [DataMember]
    private string categoryIconUrl;

    [DataMember]
    private List<string> categories;

    [DataMember]
    private string description;

    [DataMember]
    private string mMapUrl;

    [DataMember]
    private string rating;

    [DataMember]
    private string previewImageUrl;

    [DataMember]
    private string thumbnailImageUrl;

    [DataMember]
    private string language;

    [DataMember]
    private string createdBy;

    /// <summary>
    /// Non-nullable, so a date missing from the JSON stays 0 and reads back as 1970-01-01 after
    /// conversion.
    /// </summary>
    [DataMember]
    private long createdDate;

    [DataMember]
    private long lastUpdatedDate;

    public IMftCategoryData MftCategoryData
    {
        // Returns this object only for itemType "CATEGORY" (exact, case-sensitive) and null
        // otherwise; MftMapData does the same for "MAP", so an item of any other type gets null
        // from both.
        get { return itemType == "CATEGORY" ? this : null; }
    }

    public IMftMapData MftMapData
    {
        get { return itemType == "MAP" ? this : null; }
    }

    public string ItemRef
    {
        get { return itemRef; }
    }

    public string ParentCategoryItemRef
    {
        get { return parentCategoryItemRef; }
    }

    public string Name
    {
        get { return name; }
    }

    public string ItemType
    {
        get { return itemType; }
    }

    public string CategoryIconUrl
    {
        get { return categoryIconUrl; }
    }

    public List<string> Categories
    {
        get { return categories; }
    }

    public string Description
    {
        get { return description; }
    }

    public string MMapUrl
    {
        get { return mMapUrl; }
    }

    public string PreviewImageUrl
    {
        get { return previewImageUrl; }
    }

    public string Rating
    {
        get { return rating; }
    }

    public string ThumbnailImageUrl
    {
        get { return thumbnailImageUrl; }
    }

    public string Language
    {
        get { return language; }
    }

    public string CreatedBy
    {
        get { return createdBy; }
    }

    public DateTime CreatedDate
    {
        // The long is widened to long? and is never null here, so ConvertTimeDate always takes the
        // epoch path; for example, 1500 becomes 1970-01-01 00:00:01.5.
        get { return JsonUtilities.ConvertTimeDate(createdDate); }
    }

    public DateTime LastUpdatedDate
    {
        get { return JsonUtilities.ConvertTimeDate(lastUpdatedDate); }
    }
  }
}
