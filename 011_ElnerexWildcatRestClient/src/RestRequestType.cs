/*
 * Names each kind of request the client can make, grouped as connection, file, folder,
 * multi-record, version, checkout, user and contact, ACL, account, map-limit and item operations.
 * Every member has an explicit number starting at zero, so reordering the members does not change
 * their values.
 */
namespace Elnerex.Wildcat.RestClient
{
	public enum RestRequestType
	{
		/// <summary>
		/// Set to minus one, so it never collides with a real request kind, since those run from
		/// zero to forty.
		/// </summary>
		Unspecified = -1,

		Connect = 0,
		Disconnect = 1,
		Ping = 2,

		GetFile = 3,
		GetFiles = 4,
		SearchFiles = 5,
		DeleteFile = 6,
		UploadFile = 7,
		RenameFile = 8,
		UpdateContent = 9,
		DownloadFile = 10,

		GetFolder = 11,
		GetFolders = 12,
		RenameFolder = 13,
		DeleteFolder = 14,
		CreateFolder = 15,

		MoveRecords = 16,
		CopyRecords = 17,
		DeleteRecords = 18,
		DestroyRecords = 19,
		UndeleteRecords = 20,

		GetVersionList = 21,
		CreateFileVersion = 22,
		DeleteFileVersion = 23,
		ChangeFileVersionDescription = 24,
		PromoteFileVersion = 25,
		DownloadFileVersion = 26,

		CheckIn = 27,
		CheckOut = 28,
		UndoCheckIn = 29,

		GetUser = 30,
		GetAccountUsers = 31,
        GetContacts = 32,

        GetAclLists = 33,
        UpdateAcl = 34,

		AddContact = 35,

		GetAccount = 36,

		GetMapLimitReachedStatus = 37,
		
        GetMftItems = 38,
        DownloadMftFile = 39,
        DownloadMftImage = 40
	}
}
