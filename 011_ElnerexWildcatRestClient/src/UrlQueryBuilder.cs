using System;
using System.Globalization;
using System.Text;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Builds a relative URL from a path and query items.
  /// </summary>
  internal class UrlQueryBuilder
  {
    private readonly StringBuilder _url;
    private bool _hasQuery;

    public UrlQueryBuilder(string path)
    {
      _url = new StringBuilder(path);
    }

    public string Url
    {
      get { return _url.ToString(); }
    }

    /// <summary>
    /// Appends an item such as "name=value", which must already be escaped.
    /// </summary>
    public void AppendQueryItem(string item)
    {
      _url.Append(_hasQuery ? '&' : '?').Append(item);
      _hasQuery = true;
    }

    /// <summary>
    /// Appends an item such as "name={0}", with the value escaped.
    /// </summary>
    public void AppendQueryItem(string format, string value)
    {
      AppendQueryItem(string.Format(CultureInfo.InvariantCulture, format, Uri.EscapeDataString(value ?? string.Empty)));
    }
  }
}
