/*
 * Connect-call response data that adds a session id and the list of accounts to the user fields
 * inherited from JsonUserData.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace Elnerex.Wildcat.RestClient
{
    [DataContract]
    class JsonConnectResponseData : JsonUserData
    {
        [DataMember]
        private string mjSessionId;

        [DataMember]
        private List<JsonAccountData> accounts;

        public string MjSessionId
        {
            get { return mjSessionId; }
        }

        public List<JsonAccountData> Accounts
        {
            get { return accounts; }
        }
    }
}
