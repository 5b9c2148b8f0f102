/*
 * Sends GET, POST, PUT or DELETE requests through a caller-supplied HttpClient and turns each
 * response body from JSON into a T. Each Process method checks the status first, then
 * deserializes, and disposes the response when its using block ends.
 */
using System.Runtime.Serialization.Json;
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
    internal static class HttpResponseUtilities<T> where T : class
    {
        public static T Deserialize(HttpResponseMessage response)
        {
									            var jsonSerializer = new DataContractJsonSerializer(typeof (T));
            // The result is cast with as, so a read object that is not a T comes back as null
            // rather than throwing.
            return jsonSerializer.ReadObject(response.Content.ReadAsStream()) as T;
        }

        public static T ProcessGetRequest(HttpClient httpClient, string url)
        {
            using (var httpResponse = httpClient.Get(url))
            {
				            // The status is checked before the body is read, so an unsuccessful
				            // response is never handed to Deserialize.
				            httpResponse.EnsureStatusIsSuccessful();
                return Deserialize(httpResponse);
            }
        }

        public static T ProcessPostRequest(HttpClient httpClient, string url, HttpContent httpContent)
		{
			using (var httpResponse = httpClient.Post(url, httpContent))
			{
								        httpResponse.EnsureStatusIsSuccessful();
				return Deserialize(httpResponse);
			}
		}

		public static T ProcessPutRequest(HttpClient httpClient, string url, HttpContent httpContent)
        {
            using (var httpResponse = httpClient.Put(url, httpContent))
			{
								            httpResponse.EnsureStatusIsSuccessful();
                return Deserialize(httpResponse);
            }
        }

        public static T ProcessDeleteRequest(HttpClient httpClient, string url)
        {
            using (var httpResponse = httpClient.Delete(url))
			{
								            httpResponse.EnsureStatusIsSuccessful();
				return Deserialize(httpResponse);
            }
        }
    }
}
