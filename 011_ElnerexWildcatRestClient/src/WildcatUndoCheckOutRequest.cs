/*
 * Request that sends DELETE to the GetCheckoutUrl address to undo a checkout, tagged with
 * RequestType.UndoCheckIn. The file id is stored for resends.
 */
namespace Elnerex.Wildcat.RestClient
{
    public class WildcatUndoCheckOutRequest : WildcatFileRequest
    {
        private string _fileId;

        public WildcatUndoCheckOutRequest(RestRequestCallback callback) : base(callback)
        {
            callback.RequestType = RestRequestType.UndoCheckIn;
        }

        public bool Execute(string fileId)
        {
            _fileId = fileId;
            
            string requestUrl = RecordRequestsUrls.GetCheckoutUrl(fileId);
            return SendDeleteRequest(requestUrl);
        }

        internal override bool ResendInternal()
        {
            return Execute(_fileId);
        }
    }
}
