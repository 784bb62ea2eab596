// Stand-in for the host's plug-in base (KernelManageObject.CLMManageObject) and its COM wrappers
// (LMHypKernelWrp11.CLMObject, CLMBranch): the members the form page object (019) calls that the
// other files do not give.
namespace KernelManageObject
{
    public abstract partial class CLMManageObject
    {
        /// <summary>Whether the object is virtual (its display is run by its parent): kept on its wrapper, where the general tab reads it.</summary>
        public bool IsVirtual
        {
            get => (m_privateobjectwrp as LMHypKernelWrp11.CLMObject)?.IsVirtual ?? false;
            set { if (m_privateobjectwrp is LMHypKernelWrp11.CLMObject o) o.IsVirtual = value; }
        }
    }
}

namespace LMHypKernelWrp11
{
    public partial class CLMObject
    {
        /// <summary>The script events and actions this object offers, as the object sets them (names with their descriptions).</summary>
        public string[] EventsName { get; private set; }
        public string[] EventsDescription { get; private set; }
        public string[] ActionsName { get; private set; }
        public string[] ActionsDescription { get; private set; }

        public void SetEventsNameDescription(string[] names, string[] descriptions)
        {
            EventsName = (string[])names.Clone();
            EventsDescription = (string[])descriptions.Clone();
        }

        public void SetActionsNameDescription(string[] names, string[] descriptions)
        {
            ActionsName = (string[])names.Clone();
            ActionsDescription = (string[])descriptions.Clone();
        }
    }

    public partial class CLMBranch
    {
        /// <summary>The return code of a dependant program on which the default branch is taken.</summary>
        public int DefBranchOnDepExeRetCode { get; set; }
    }
}
