/*
 * Check-in request that sends createVersion as a form value in a PUT to the URL from
 * GetCheckoutUrl. The file id and flag are stored so ResendInternal can repeat the call with the
 * same arguments.
 */
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
    public class WildcatCheckInFileRequest : WildcatFileRequest
    {
        private string _fileId;
				private bool _createVersion;

        public WildcatCheckInFileRequest(RestRequestCallback callback) : base(callback)
        {
            callback.RequestType = RestRequestType.CheckIn;
        }

        public bool Execute(string fileId, bool createVersion)
        {
            _fileId = fileId;
						_createVersion = createVersion;

            string requestUrl = RecordRequestsUrls.GetCheckoutUrl(fileId);
						// The boolean is sent as the lowercase text "true" or "false".
						HttpContent httpContent = CreateContent("createVersion", createVersion ? "true" : "false");
            return SendPutRequest(requestUrl, httpContent);
        }

        internal override bool ResendInternal()
        {
            return Execute(_fileId, _createVersion);
        }
    }
}
