/*
 * Describes a failed request by its HTTP status, a service-side status number and the exception.
 */
using System;
using System.Net;

namespace Elnerex.Wildcat.RestClient
{
	public interface IRestRequestError
	{
		HttpStatusCode HttpStatusCode { get; }
		int WildcatStatusCode { get; }
		Exception Exception { get; }
	}
}
