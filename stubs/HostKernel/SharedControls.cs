// Stand-in for the host kernel's palette lookup (LMHypKernelWrp11.CLMKernel) in the form the
// property grid's palette editor calls late-bound: without the last flag.
namespace LMHypKernelWrp11
{
    public partial class CLMKernel
    {
        public void FindColorInPalette(string color, out double alpha, out int r, out int g, out int b, out int lum)
            => FindColorInPalette(color, out alpha, out r, out g, out b, out lum, 0);
    }
}
