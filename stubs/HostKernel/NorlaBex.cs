// Stand-in for the host's plug-in base (KernelManageObject.CLMManageObject) and kernel
// (LMHypKernelWrp11.CLMKernel): the members the jQuery Mobile navbar (014) calls that the other
// files do not give.
namespace KernelManageObject
{
    public abstract partial class CLMManageObject
    {
        /// <summary>Whether the object may get a border frame: kept on its wrapper, where the general tab reads it.</summary>
        public bool SupportsFrame
        {
            get => (m_privateobjectwrp as LMHypKernelWrp11.CLMObject)?.SupportsFrame ?? false;
            set { if (m_privateobjectwrp is LMHypKernelWrp11.CLMObject o) o.SupportsFrame = value; }
        }
    }
}

namespace LMHypKernelWrp11
{
    public partial class CLMKernel
    {
        /// <summary>The undo step of an object's change, as the navbar's item editor pushes it (one argument).</summary>
        public void PushUndoModifyObject(CLMObject obj) => PushUndoModifyObject(obj, false);
    }
}
