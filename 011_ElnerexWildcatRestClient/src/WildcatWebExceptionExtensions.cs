/*
 * Extension that tells whether a WebException's status belongs to the fixed set for which requests
 * may be resent.
 */
using System.Collections.Generic;
using System.Net;

namespace Elnerex.Wildcat.RestClient
{
  public static class WildcatWebExceptionExtensions
  {
    private static List<WebExceptionStatus> _webExceptionsToProcess = new List<WebExceptionStatus>()
    {
      WebExceptionStatus.NameResolutionFailure,
      WebExceptionStatus.ConnectFailure,
      WebExceptionStatus.ReceiveFailure,
      WebExceptionStatus.SendFailure,
      WebExceptionStatus.KeepAliveFailure,
      WebExceptionStatus.ProtocolError,
      WebExceptionStatus.Timeout
    };

    public static bool AllowResendingRequests(this WebException webException)
		{
      // A null exception, or any status not in the list, returns false.
      return webException != null && _webExceptionsToProcess.Contains(webException.Status);
		}
  }
}
