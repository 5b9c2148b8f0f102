/*
 * Callbacks for a new session id, a reconnect attempt and a failed reauthentication.
 */
using System;

namespace Elnerex.Wildcat.RestClient
{
	public interface IWildcatClientNotifications
	{
		void OnAuthenticated(String sessionId);
		void OnReconnecting();
		void OnFailedToReauthenticate();
	}
}
