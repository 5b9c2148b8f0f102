/*
 * Static helpers for JSON serialization, converting millisecond timestamps and escaping text for
 * use inside JSON strings.
 */
using System;
using System.IO;
using System.Runtime.Serialization.Json;
using System.Text;

namespace Elnerex.Wildcat.RestClient
{
  static class JsonUtilities
  {
    public static string CreateJsonString(object o)
    {
      // The serializer is built for the runtime type, so a derived object is written with all of
      // its data members.
      var serializer = new DataContractJsonSerializer(o.GetType());
      using (MemoryStream stream = new MemoryStream())
      {
        serializer.WriteObject(stream, o);
        return Encoding.UTF8.GetString(stream.ToArray());
      }
    }

    public static DateTime ConvertTimeDate(long? javaTimeStamp)
    {
      if (javaTimeStamp != null)
      {
        DateTime epoch = new DateTime(1970, 1, 1, 0, 0, 0, 0);
        // Divides milliseconds by 1000.0 to get fractional seconds; 90061000 gives 1970-01-02
        // 01:01:01, with DateTimeKind Unspecified.
        return epoch.AddSeconds(javaTimeStamp.Value/1000.0);
      }

      // A null timestamp yields DateTime.MinValue.
      return new DateTime();
    }

    public static string ConvertSpecialCharacters(string inputString)
    {
      // Backslashes must be doubled before quotes are escaped; the other order would double the
      // backslash just added before each quote.
      return inputString.Replace(@"\", @"\\").Replace("\"", "\\\"");
    }
  }
}
