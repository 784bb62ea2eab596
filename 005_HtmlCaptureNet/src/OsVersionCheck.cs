/*
 * Returns true for OS major version 6 or higher, for 5.2 whose service pack string compares at or
 * above SP1, and for 5.1 at or above SP3.
 */
using System;

static class OsVersionCheck
{

    public static bool IsVistaOrLater()
    {
        OperatingSystem o = Environment.OSVersion;
        if (o.Version.Major >= 6)
        {
            return true;
        }
        if (o.Version.Major == 5)
        {
            if (o.Version.Minor == 2 && o.ServicePack.CompareTo("SP1") >= 0)
            {
                return true;
            }

            if (o.Version.Major == 5 && o.Version.Minor == 1 && o.ServicePack.CompareTo("SP3") >= 0)
            {
                return true;
            }
        }
        return false;
    }

}
