/*
 * Builds relative request paths for item contents, images and item listings. Each method starts
 * from a path derived from an item reference or a fixed segment, adds query items through
 * UrlQueryBuilder, and returns its Url. Formatting uses the invariant culture so the text is not
 * localized.
 */
using System.Globalization;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents the request commands that can be used to retrieve images and site content.
  /// </summary>
  static class MftRequestsUrls
  {
    public static string GetContentUrl (string itemRef)
    {
      // For example, itemRef "a1" gives "a1/contents".
      return string.Format (CultureInfo.InvariantCulture, "{0}/contents", itemRef);
    }

    public static string GetImageUrl (string itemRef, string imageType)
    {
      UrlQueryBuilder builder = new UrlQueryBuilder (string.Format (CultureInfo.InvariantCulture, "{0}/image", itemRef));
      // Appended without the emptiness check that the item listing filters use.
      builder.AppendQueryItem ("imageType={0}", imageType);
      return builder.Url;
    }

    public static string GetDynamicImageUrl (string itemRef, int width, int height)
    {
      UrlQueryBuilder builder = new UrlQueryBuilder (string.Format (CultureInfo.InvariantCulture, "{0}/image", itemRef));
      builder.AppendQueryItem ("imageType=dynamic");

      // Only one dimension is sent: a positive width wins, height is used only when width is zero
      // or negative, and with neither positive the URL asks for a dynamic image with no size.
      if (width > 0)
      {
        // Use InvariantCulture here to prevent decimal points from being converted to commas.
        builder.AppendQueryItem ("width={0}", width.ToString (CultureInfo.InvariantCulture));
      }
      else if (height > 0)
      {
        // Use InvariantCulture here to prevent decimal points from being converted to commas.
        builder.AppendQueryItem ("height={0}", height.ToString (CultureInfo.InvariantCulture));
      }

      return builder.Url;
    }

    public static string GetItemsUrl (string productType, string galleryType, string locale, string itemType, string parentCategoryRef)
    {
      // Each filter below is added only when non-empty, in this fixed order, and parentCategoryRef
      // goes out under the query name itemRef. With every argument empty the result is the bare
      // items path.
      UrlQueryBuilder builder = new UrlQueryBuilder ("items");

      if (!string.IsNullOrEmpty (productType))
      {
        builder.AppendQueryItem ("productType={0}", productType);
      }
      if (!string.IsNullOrEmpty (galleryType))
      {
        builder.AppendQueryItem ("galleryType={0}", galleryType);
      }
      if (!string.IsNullOrEmpty (locale))
      {
        builder.AppendQueryItem ("locale={0}", locale);
      }
      if (!string.IsNullOrEmpty (itemType))
      {
        builder.AppendQueryItem ("itemType={0}", itemType);
      }
      if (!string.IsNullOrEmpty (parentCategoryRef))
      {
        builder.AppendQueryItem ("itemRef={0}", parentCategoryRef);
      }
      return builder.Url;
    }
  }
}
