using System;
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Client of the gallery (MFT) service. It shares the request sender of <see cref="RestAccessManager"/>.
  /// </summary>
  public class MftClient : RestClient
  {
    internal MftClient(RequestSender requestSender, EventHandler<SendCompletedEventArgs> sendCompletedCallback)
      : base(requestSender)
    {
      SendCompletedCallback = sendCompletedCallback;
    }
  }
}
