/*
 * Declares internal version constants: two dotted version strings and three read-only two-byte
 * arrays, all static.
 */
using System;

internal class _XceedVersionInfo
{
  public const string Version = "7.1.23524.12120";
  public const string BaseVersion = "7.1";

  /// <summary>
  /// The bytes 7, 1 here match the two numbers in BaseVersion "7.1".
  /// </summary>
  public static readonly byte[] DMSMinVersion = new byte[] {
    7, 1,
  };

  public static readonly byte[] UploadLatestVersion = new byte[] {
    3, 1,
  };

  public static readonly byte[] UploadMinVersion = new byte[] {
    3, 1,
  };
}
