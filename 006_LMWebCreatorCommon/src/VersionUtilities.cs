using System;

namespace LMWebCreatorCommon
{
    // Shared version-formatting helpers.
    // FormatVersionStringAsDWORD packs a dotted "major.minor.patch.build"
    // string into a single DWORD (8 bits per component, big-endian order).
    public static class VersionUtilities
    {
        public static uint FormatVersionStringAsDWORD(string versionString)
        {
            if (versionString == null)
                return 0;

            string[] parts = versionString.Trim().Split('.');
            uint major = 0, minor = 0, build = 0, revision = 0;

            if (parts.Length > 0)
                uint.TryParse(parts[0], out major);
            if (parts.Length > 1)
                uint.TryParse(parts[1], out minor);
            if (parts.Length > 2)
                uint.TryParse(parts[2], out build);
            if (parts.Length > 3)
                uint.TryParse(parts[3], out revision);

            return ((major & 0xFF) << 24) | ((minor & 0xFF) << 16) | ((build & 0xFF) << 8) | (revision & 0xFF);
        }

        // Widens the DWORD result into a double.
        public static double VersionStringToDouble(string versionString)
        {
            // The result is the packed integer, not a decimal such as 1.2. Comparisons between
            // versions keep the same order as the packed value.
            return FormatVersionStringAsDWORD(versionString);
        }
    }
}
