/*
 * An access-control entry: its type and the list of permissions it names.
 */
using System.Collections.Generic;

namespace Elnerex.Wildcat.RestClient
{
	public interface IWildcatAclData
	{
		string AclType { get; }
		List<string> Permissions { get; }
	}
}
