// Stand-in for the host plug-in base's HttpsString (KernelManageObject) and the page wrapper's
// resource language (LMHypPageWRP11.CLMPage.WebResLang), as the photo gallery calls them.
using System;
using System.ComponentModel;
using System.Globalization;

namespace KernelManageObject
{
    /// <summary>
    /// An address held as a string: it converts to and from string both ways, and its
    /// TypeConverter makes JSON serialisers write and read it as a plain string.
    /// </summary>
    [TypeConverter(typeof(HttpsStringConverter))]
    public sealed class HttpsString
    {
        private readonly string m_value;

        public HttpsString(string value) => m_value = value;

        public static implicit operator string(HttpsString s) => s?.m_value;
        public static implicit operator HttpsString(string s) => s == null ? null : new HttpsString(s);

        public override string ToString() => m_value;
        public override bool Equals(object obj) => obj is HttpsString s && s.m_value == m_value;
        public override int GetHashCode() => m_value?.GetHashCode() ?? 0;
    }

    public sealed class HttpsStringConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) =>
            sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);

        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType) =>
            destinationType == typeof(string) || base.CanConvertTo(context, destinationType);

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) =>
            value is string s ? new HttpsString(s) : base.ConvertFrom(context, culture, value);

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) =>
            destinationType == typeof(string) && value is HttpsString h ? h.ToString() : base.ConvertTo(context, culture, value, destinationType);
    }
}

namespace LMHypPageWRP11
{
    public partial class CLMPage
    {
        /// <summary>The language of the page's texts: the application's language without its region ("en" for "en-US").</summary>
        public string WebResLang
        {
            get
            {
                Kernel.GetAppliactionLanguage(out string lang);
                return (lang ?? "").Split('-')[0];
            }
        }
    }
}
