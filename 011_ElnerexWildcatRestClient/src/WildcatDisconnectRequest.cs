namespace Elnerex.Wildcat.RestClient
{
  /// <summary>
  /// Represents a request to end the session with the Wildcat service.
  /// </summary>
  public class WildcatDisconnectRequest : WildcatRequest
  {
    public WildcatDisconnectRequest(RestRequestCallback callback) : base(callback)
    {
      callback.RequestType = RestRequestType.Disconnect;
    }

    public bool Execute()
    {
      return SendDeleteRequest(UserRequestsUrls.AuthenticateUrl);
    }

    internal override bool ResendInternal()
    {
      return Execute();
    }
  }
}
