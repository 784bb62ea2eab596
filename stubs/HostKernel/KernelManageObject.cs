// Stand-in for the host's plug-in base class (KernelManageObject.CLMManageObject): what a page
// object overrides, with the defaults that the host relies on when it does not.
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace KernelManageObject
{
    public abstract partial class CLMManageObject
    {
        /// <summary>Each page object's tab, created once per dllname and reused for the next object.</summary>
        public static Dictionary<string, object> m_tabelems = new Dictionary<string, object>();

        /// <summary>The kernel's CLMObject for this page object, set by Init.</summary>
        public object m_privateobjectwrp;

        public abstract void Init(object objet);

        /// <summary>Whether the object offers appearance effects: kept on its wrapper, where the general tab reads it.</summary>
        public bool SupportsApparition
        {
            get => (m_privateobjectwrp as LMHypKernelWrp11.CLMObject)?.SupportsApparition ?? false;
            set { if (m_privateobjectwrp is LMHypKernelWrp11.CLMObject o) o.SupportsApparition = value; }
        }

        public virtual string ObjectName => "";
        public virtual void GetDefaultWH(ref int w, ref int h) { }
        public virtual string SetPageMarkerTag() => "OBJECT {";
        public virtual bool Save(KernFileIO.KernFileIO fio) => true;
        public virtual bool Load(KernFileIO.KernFileIO fio) => true;
        public virtual void PreSave() { }
        public virtual void Draw(Graphics graf, int xi, int yi, int wi, int hi) { }
        public virtual void DrawThumbnail(Graphics graf, int wi, int hi) { }
        public virtual void ReGenerate() { }
        public virtual bool OnActivated() => false;
        public virtual void Destroy() { }
        public virtual void CopyFrom(CLMManageObject obj) { }
        public virtual object GetPropertyClass() => null;
        public virtual void ShowTabElement(TabPage tab) { }
        /// <summary>The shared tabs: the object initialises the host's general, position, actions and roll-over tabs.</summary>
        public virtual void SetTabOptions(object tab) { }
        public virtual void SetTabPosition(object tab) { }
        public virtual void SetTabActions(object tab) { }
        public virtual void SetTabRollOver(object tab) { }
        public virtual object GetTabLink(object tab) => tab;
        public virtual string GetPresetName() => "";
        public virtual string GetInfo() => "";
        public virtual int WantLink() => 0;
        public virtual bool WantDefaultVisualActions() => true;
        public virtual bool WantAdvancedVisualActions() => false;
        public virtual bool WantDefaultMouseEvents() => true;
        public virtual bool WantDefaultControlBarActions() => true;
        public virtual void SizeChange(ref int xi, ref int yi, ref int wi, ref int hi) { }
        public virtual void GetAnchorFlags(ref bool bMove, ref bool bForceProportional, ref bool bLeft, ref bool bTop, ref bool bRight, ref bool bBottom) { }

        /// <summary>True when the host should wait for the object's preview page to load.</summary>
        public virtual bool IsUsingWebBrowser() => false;
        public virtual string GetLinkToWebPage() => "";

        /// <summary>Writes the object's CSS rule, and the frame's rule where there is one.</summary>
        public virtual bool ExportCSSObject(KernFileIO.KernFileIO fio, string strCSSObj, string strCSSFrame, string userid, int zindex, bool visible, int x, int y, int w, int h)
        {
            fio.WriteString(visible ? strCSSObj : strCSSObj.Replace("}", "visibility:hidden;}"));
            if (!string.IsNullOrEmpty(strCSSFrame)) fio.WriteString(strCSSFrame);
            return true;
        }

        public virtual bool ExportHTMLLayoutObjectPre(KernFileIO.KernFileIO fio, string strFrameStart, string strFrameEnd, string alt, string userid, ref int tab)
        {
            fio.WriteString("<div id='" + userid + "'></div>");
            return true;
        }

        public virtual bool ExportToDHTML(KernFileIO.KernFileIO fio, string userid, string strBaseParam) => true;
        public virtual bool ExportDHTMLOtherScriptPre(KernFileIO.KernFileIO fio, int zindex, KernFileIO.KernFileIO fiojs) => true;
        public virtual bool ExportDHTMLOtherScriptNext(KernFileIO.KernFileIO fio, int zindex, KernFileIO.KernFileIO fiojs) => true;
    }
}
