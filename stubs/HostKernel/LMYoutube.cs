// Stand-in for the host kernel's undo (LMHypKernelWrp11.CLMKernel), as the C# page objects call
// it: the object wrapper passed by reference as an object.
namespace LMHypKernelWrp11
{
    public partial class CLMKernel
    {
        public void PushUndoModifyObject(ref object obj, bool b) => PushUndoModifyObject(obj as CLMObject, b);
    }
}
