using System;
using System.Net;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Describes why a request failed: a network exception, or the HTTP status with the service's own status code.
  /// </summary>
  internal class RestRequestError : IRestRequestError
  {
    public RestRequestError(Exception exception, HttpStatusCode httpStatusCode, int wildcatStatusCode)
    {
      Exception = exception;
      HttpStatusCode = httpStatusCode;
      WildcatStatusCode = wildcatStatusCode;
    }

    public HttpStatusCode HttpStatusCode { get; private set; }

    public int WildcatStatusCode { get; private set; }

    public Exception Exception { get; private set; }
  }
}
