/*
 * Builds the relative URLs of the user, account, contact and record requests. Ids placed in path
 * segments are escaped with Uri.EscapeDataString, and query parts go through UrlQueryBuilder,
 * which escapes each value and joins the items with '?' first, then '&'.
 */
using System;

namespace Elnerex.Wildcat.RestClient
{
  // The paths of the Wildcat service's requests, relative to the service URL given to WildcatClient.Connect.

  static class UserRequestsUrls
  {
    public const string AuthenticateUrl = "authenticate";

    public static string GetUserUrl(string userId)
    {
      // Escaping keeps an id in one segment: "a/b" becomes "users/a%2Fb"; a null id throws
      // ArgumentNullException.
      return "users/" + Uri.EscapeDataString(userId);
    }

    public static string GetAccountUsersUrl(string accountRefId, string accountRole)
    {
      UrlQueryBuilder builder = new UrlQueryBuilder(AccountRequestsUrls.GetAccountUrl(accountRefId) + "/users");
      if (!string.IsNullOrEmpty(accountRole))
      {
        // For a null or empty role the item is left out, giving just "accounts/{id}/users".
        builder.AppendQueryItem("role={0}", accountRole);
      }
      return builder.Url;
    }
  }

  static class AccountRequestsUrls
  {
    public static string GetAccountUrl(string accountId)
    {
      return "accounts/" + Uri.EscapeDataString(accountId);
    }

    public static string GetMapLimitReachedUrl(string accountId, string rootFolderId)
    {
      UrlQueryBuilder builder = new UrlQueryBuilder(GetAccountUrl(accountId) + "/maplimitreached");
      // This item is always added; a null rootFolderId yields "rootFolderId=" because the builder
      // turns null into an empty value.
      builder.AppendQueryItem("rootFolderId={0}", rootFolderId);
      return builder.Url;
    }
  }

  static class ContactRequestsUrls
  {
    public static string GetContactsUrl()
    {
      return "contacts";
    }
  }

  static class RecordRequestsUrls
  {
    public const string BasePath = "records";

    public static string GetItemUrl(string itemId)
    {
      return BasePath + "/" + Uri.EscapeDataString(itemId);
    }

    public static string GetCheckoutUrl(string fileId)
    {
      return GetItemUrl(fileId) + "/checkout";
    }

    public static string GetFilesUrl(string parentFolderId, bool showDeleted)
    {
      UrlQueryBuilder builder = new UrlQueryBuilder(BasePath);
      builder.AppendQueryItem("parentId={0}", parentFolderId);
      // Example: GetFilesUrl("f1", false) gives "records?parentId=f1&showDeleted=false".
      builder.AppendQueryItem("showDeleted={0}", showDeleted ? "true" : "false");
      return builder.Url;
    }

    public static string SearchFilesUrl(string accountRefId, string query)
    {
      UrlQueryBuilder builder = new UrlQueryBuilder(BasePath + "/search");
      builder.AppendQueryItem("accountRefId={0}", accountRefId);
      // The query text is escaped, so "a b" is sent as "query=a%20b".
      builder.AppendQueryItem("query={0}", query);
      return builder.Url;
    }

    public static string GetDeleteUrl()
    {
      return BasePath + "/delete";
    }

    public static string GetUndeleteUrl()
    {
      return BasePath + "/undelete";
    }

    public static string GetDestroyUrl()
    {
      return BasePath + "/destroy";
    }
  }
}
