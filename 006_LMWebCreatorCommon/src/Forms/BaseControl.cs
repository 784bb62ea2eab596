using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;

namespace LMWebCreatorCommon.Forms
{
    // Base UserControl that mirrors BaseForm's localization support: exposes
    // a "#Custom" FormLanguage and EnableLocalization property forwarded to the
    // control's Language/Localizable properties via TypeDescriptor.
    public class BaseControl : UserControl
    {
        /// <summary>
        /// Language is exposed through TypeDescriptor, so when that property is absent, get returns
        /// null and set does nothing.
        /// </summary>
        [Category("#Custom")]
        [TypeConverter(typeof(MyCultureInfoConverter))]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CultureInfo FormLanguage
        {
            get => TypeDescriptor.GetProperties(this)["Language"]?.GetValue(this) as CultureInfo;
            set => TypeDescriptor.GetProperties(this)["Language"]?.SetValue(this, value);
        }

        [Category("#Custom")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool EnableLocalization
        {
            // When the Localizable property is missing or is not a bool, the getter reports false.
            get => (TypeDescriptor.GetProperties(this)["Localizable"]?.GetValue(this) as bool?) ?? false;
            set => TypeDescriptor.GetProperties(this)["Localizable"]?.SetValue(this, value);
        }
    }
}
