/*
 * Groups the fixed base URLs of the remote services as public constants, including three
 * form-posting endpoints; each is a const, so callers compile its value in directly.
 */
using System;

namespace BelreRio
{
    public static class SystemUrls
    {
        private const Boolean Debug = false;

        public const string TEMPLATECREATOR_URL = "https://wc-tc.vendor.example/";
        public const string WCAPI_URL = "https://wcapi.vendor.example";
        public const string WEBSERVICES_URL = "https://webservices.vendor.example";
        /// <summary>
        /// TEMPLATECREATOR_URL and this path end with a slash while WCAPI_URL and WEBSERVICES_URL
        /// do not, so joining a path needs a separator only for the latter two.
        /// </summary>
        public const string TEMPLATECREATOR_DOWNLOADPATH = "https://wc-tc.vendor.example/upload/download/";

        public const string DATAFORM_POSTURL_ASP = "https://webservices.vendor.example/send-form/dataformV6";
        public const string DATAFORM_POSTURL_PHP = "https://webservices.vendor.example/send-form/dataformMC";
        public const string DATAFORM_POSTURL_3 = "https://webservices.vendor.example/send-form/dataform";

        public const string GoogleMapApi = "https://www.vendor.example/fr/GoogleMapAPI/";

        public const string LatestAnnouncements = "https://wcapi.vendor.example/latestannouncement";
        public const string UPDATE_API_URL = "https://wcapi.vendor.example/update";

    }
}
