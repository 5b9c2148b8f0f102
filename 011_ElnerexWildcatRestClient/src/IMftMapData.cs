/*
 * A map item that adds to the shared item fields a list of category names, a description, URLs for
 * the map and its preview and thumbnail images, language, rating, author, and creation and update
 * dates.
 */
using System;
using System.Collections.Generic;

namespace Elnerex.Wildcat.RestClient
{
    public interface IMftMapData: IMftData
    {
        List<String> Categories { get; }
        string Description { get; }
        string MMapUrl { get; }
        string PreviewImageUrl { get; }
        string ThumbnailImageUrl { get; }
        string Language { get; }
        string Rating { get; }
        string CreatedBy { get; }
        DateTime CreatedDate { get; }
        DateTime LastUpdatedDate { get; }
    }
}
