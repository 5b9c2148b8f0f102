/*
 * Two callback contracts: one receives an HTTP content body, the other a string dictionary of
 * response cookies.
 */
using System.Collections.Generic;
using Microsoft.Http;

namespace Elnerex.Wildcat.RestClient
{
	internal interface IProcessHttpContent
	{
		void ProcessHttpContent(HttpContent content);
	}

	internal interface IProcessResponseCookies
	{
		void ProcessResponseCookies(Dictionary<string, string> cookies);
	}
}
