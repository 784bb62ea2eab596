/*
 * Base form that adds localization properties for the designer, small helpers for thread
 * marshaling and text-box auto-advance, and a recursive restyling pass. LMInitControls reads the
 * edit-font settings from AppCtx.Kernel and applies that font to PropertyGrid and TextBox
 * controls. The font size comes from GetEditFontSize, so those controls are no taller than a text
 * box in the reference font. 22x22 buttons are handed to ButExtender. Initalize only walks the
 * Controls tree that exists at call time, so it has to run after the controls are created.
 */
using LMWebCreatorCommon.Context;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace LMWebCreatorCommon.Forms
{
  public class BaseForm : Form
  {
    [Category("#Custom")]
    [TypeConverter(typeof(MyCultureInfoConverter))]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public System.Globalization.CultureInfo FormLanguage
    {
      // Language is looked up through TypeDescriptor. When no such property is registered, the
      // null-conditional makes get return null and set do nothing.
      get => TypeDescriptor.GetProperties(this)["Language"]?.GetValue(this) as System.Globalization.CultureInfo;
      set => TypeDescriptor.GetProperties(this)["Language"]?.SetValue(this, value);
    }

    [Category("#Custom")]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public bool EnableLocalization
    {
      // A missing Localizable property, or a value that is not a bool, reads as false.
      get => (TypeDescriptor.GetProperties(this)["Localizable"]?.GetValue(this) as bool?) ?? false;
      set => TypeDescriptor.GetProperties(this)["Localizable"]?.SetValue(this, value);
    }

    public BaseForm() : base()
    {
      InitializeComponent();
    }

    protected void Initalize()
    {      
      LMInitControls(Controls);
    }

    protected void NextTab(TextBox objFrom, TextBox objTo)
    {
      // Once the source box holds MaxLength characters, focus moves to the target and its text is
      // selected, so further typing replaces it.
      if (objFrom.Text.Length >= objFrom.MaxLength)
      {
        objTo.Focus();
        objTo.SelectAll();
      }
    }

    public void InvokeOrNot(Action action)
    {
      if (InvokeRequired)
      {        
        // Invoke blocks the calling thread until the UI thread has run the action. On the UI
        // thread the action runs inline instead.
        this.Invoke(action);
      }
      else
      {
        action();
      }
    }

    public void LMInitControls(Control.ControlCollection controls)
    {
      var fontName = AppCtx.Kernel.GetEditFont();
      var fontRef = AppCtx.Kernel.GetEditFontRef();
      var fontRefSize = AppCtx.Kernel.GetEditFontSizeRef();
      foreach (Control control in controls)
      {
        // The match is on the exact full type name, so subclasses such as a derived TextBox are
        // not restyled.
        switch (control.GetType().FullName)
        {
          case "System.Windows.Forms.PropertyGrid":
            control.Font = new System.Drawing.Font(fontName, GetEditFontSize(fontRef, fontName, fontRefSize), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            break;
          case "System.Windows.Forms.TextBox":
            control.Font = new System.Drawing.Font(fontName, GetEditFontSize(fontRef, fontName, fontRefSize), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            break;
          case "System.Windows.Forms.Button":
            if (control.Width == 22 && control.Height == 22)
            {
              // The extender instance is not kept here.
              new ButExtender(control as Button);
            }
            break;
        }
        // Recurses into every control, matched or not, so controls nested in panels are restyled
        // too. The font settings are re-read at each level.
        LMInitControls(control.Controls);
      }
    }

    /// <summary>
    /// Steps down from 20pt by 0.75 until a TextBox in EditFont is no taller than one in RefFont at
    /// RefFontSize. Example: if 9.5pt is the first size that fits, 14 steps are taken (20 -
    /// 14*0.75) and 9.5 plus epsilon is returned. If no size fits, the loop ends at 0.5 and that
    /// value is returned.
    /// </summary>
    public static float GetEditFontSize(string RefFont, string EditFont, float RefFontSize)
    {
      using (var txtRef = new TextBox())
      using (var txtEdit = new TextBox())
      using (var refFont = new Font(RefFont, RefFontSize))
      {
        txtRef.Font = refFont;

        const float maxSearch = 20;
        const float step = 0.75f;
        const float epsilon = 0.0000001f;

        float size = maxSearch;
        Font editFont = null;

        for (; size >= 1; size -= step)
        {
          var newFont = new Font(EditFont, size);
          txtEdit.Font = newFont;
          // The previous probe font is disposed only after the new one is assigned, so the box
          // never holds a disposed font.
          editFont?.Dispose();
          editFont = newFont;

          if (txtEdit.Height <= txtRef.Height)
            break;

        }
        editFont?.Dispose();
        return size + epsilon;
      }
    }

    private void InitializeComponent()
    {
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Text = "BaseForm";
    }
  }

  public class MyCultureInfoConverter : System.ComponentModel.CultureInfoConverter
  {
    private readonly string[] _languages = { "fr", "de", "es", "nl" };

    public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
    {
      // Keeps only cultures whose Name equals one of the codes exactly, so "fr-FR" is excluded and
      // only the neutral cultures appear.
      List<System.Globalization.CultureInfo> cultureInfoList = System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.SpecificCultures | System.Globalization.CultureTypes.NeutralCultures).Where(x => _languages.Contains(x.Name)).ToList();
      // The invariant culture is inserted at index 0 so it is the first entry in the designer
      // dropdown.
      cultureInfoList.Insert(0, System.Globalization.CultureInfo.InvariantCulture);
      return new System.ComponentModel.TypeConverter.StandardValuesCollection(cultureInfoList);
    }
  }
}
