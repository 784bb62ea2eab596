/*
 * Property grid class for the photo gallery object: it binds to the kernel object through the base
 * class, keeps the owning OBJServicePhotogallery, and hides the inherited link, tooltip, rollover
 * and event action properties from the grid.
 */
using System.Drawing.Design;
using System.Windows.Forms;
using System.ComponentModel;
using LanneTec;
using LMHypKernelWrp11;
using LMWebCreatorCommon.ParameterAttributes;


namespace LMServicePhotogallery
{
    public class ServicePhotogalleryPropertyClass : ClassBasePropertiesObject
    {
        public ServicePhotogalleryPropertyClass(CLMObject objet, KernelManageObject.CLMManageObject manobjet)
        {
            m_obj = null;
            object tempobjet = objet;
            // SetObjectBase takes an object by ref, so the kernel object goes through a temporary
            // and is cast back afterwards.
            SetObjectBase(ref tempobjet);
            objet = (CLMObject)tempobjet;
            this.m_obj = (OBJServicePhotogallery)manobjet;
        }

        private OBJServicePhotogallery m_obj;

        [Browsable(false)]
        public new CLink Link => base.Link;

        [Browsable(false)]
        public new string ToolTip => base.ToolTip;

        [Browsable(false)]
        public new string RollOver => base.RollOver;

        [Browsable(false)]
        public new string Event_Action => base.Event_Action;
    }
}
