/*
 * Exposes a Youtube object to property browsing. The constructor hands the kernel object to the
 * base class through SetObjectBase and keeps the managing object as OBJYoutube. Link, ToolTip,
 * RollOver and Event_Action are re-declared read-only over the base values and marked
 * Browsable(false), so property grids do not show them.
 */
using LMHypKernelWrp11;
using LanneTec;
using System.ComponentModel;
using KernelManageObject;

namespace LMYoutube
{
    public class YoutubePropertyClass : ClassBasePropertiesObject
    {

        public YoutubePropertyClass(CLMObject objet, CLMManageObject manobjet)
        {

            m_obj = null;
            object objetBase = objet;
            SetObjectBase(ref objetBase);
            objet = (CLMObject)objetBase;

            // The cast through object needs manobjet to really be an OBJYoutube, or it throws.
            m_obj = (OBJYoutube)(object)manobjet;

        }

        private OBJYoutube m_obj;

        [Browsable(false)]
        public CLink Link
        {
            get
            {
                return base.Link;
            }
        }

        [Browsable(false)]
        public string ToolTip
        {
            get
            {
                return base.ToolTip;
            }
        }

        [Browsable(false)]
        public string RollOver
        {
            get
            {
                return base.RollOver;
            }
        }

        [Browsable(false)]
        public string Event_Action
        {
            get
            {
                return base.Event_Action;
            }
        }

    }


}
