/*
 * Fields shared by stored items, which the file and folder interfaces extend: id, parent and
 * account references, path, name, creator and modifier, a soft-deletion flag, creation and
 * modification dates, and permission and veto lists.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization.Json;

namespace Elnerex.Wildcat.RestClient
{
	public interface IWildcatRecord
	{
		string Id { get; }
		string ParentId { get; }
        string AccountRefId { get; }
		string Path { get; }
		string Name { get; }
		string CreatedBy { get; }
        string ModifiedBy { get; }
		bool SoftDeleted { get; }
        DateTime CreatedDate { get; }
        DateTime ModifiedDate { get; }
		List<string> Permissions { get; }
		List<string> Veto { get; }
	}
}
