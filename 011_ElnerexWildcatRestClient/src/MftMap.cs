/*
 * Map item that copies the map-specific fields from IMftMapData at construction; later changes to
 * the source are not reflected, except through the shared Categories list.
 */
using System;
using System.Collections.Generic;
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  public class MftMap : MftItem, IMftMapData
  {
    public MftMap(IMftMapData item) : base (item)
    {
      Description = item.Description;
      MMapUrl = item.MMapUrl;
      PreviewImageUrl = item.PreviewImageUrl;
      ThumbnailImageUrl = item.ThumbnailImageUrl;
      Language = item.Language;
      CreatedBy = item.CreatedBy;
      CreatedDate = item.CreatedDate;
      LastUpdatedDate = item.LastUpdatedDate;
      // Assigns the list reference itself, so this map and the source data share one list object.
      Categories = item.Categories;
      Rating = item.Rating;
    }

    public List<string> Categories { get; internal set; }

    public string Description { get; internal set; }

    public string  MMapUrl { get; internal set;}

    public string PreviewImageUrl { get; internal set;}

    public string ThumbnailImageUrl { get; internal set; }

    public string Language { get; internal set; }

    public string Rating { get; internal set; }

    public string CreatedBy { get; internal set; }

    public DateTime CreatedDate { get; internal set; }

    public DateTime LastUpdatedDate { get; internal set; }

    #region Browser Members

    /// <summary>
    /// Maps show their thumbnail image as the icon.
    /// </summary>
    public override string IconUrl { get { return ThumbnailImageUrl; } }

    #endregion Browser Members
  }
}
