using System.Globalization;
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Base class of the requests whose response is one <see cref="WildcatFile"/>.
  /// </summary>
  public abstract class WildcatFileRequest : WildcatRequest
  {
    protected WildcatFileRequest(RestRequestCallback callback) : base(callback)
    {
    }

    /// <summary>
    /// Creates the JSON body {"name":"value"}.
    /// </summary>
    protected static HttpContent CreateContent(string name, string value)
    {
      return HttpContent.Create(string.Format(CultureInfo.InvariantCulture, "{{\"{0}\":\"{1}\"}}",
        JsonUtilities.ConvertSpecialCharacters(name), JsonUtilities.ConvertSpecialCharacters(value)));
    }

    internal override object DeserializeResponse(HttpResponseMessage httpResponseMessage)
    {
      return new WildcatFile(HttpResponseUtilities<JsonFileData>.Deserialize(httpResponseMessage));
    }
  }
}
