using System.Text.RegularExpressions;
using LMHypKernelWrp11;

namespace LMWebCreatorCommon
{
    public static class utils
    {
        /// <summary>
        /// An object name becomes a script identifier in the exported page: it starts with a
        /// letter or '_' and holds only letters, digits and '_'.
        /// </summary>
        public static bool IsObjectNameValid(CLMKernel kernel, string name)
        {
            return name != null && Regex.IsMatch(name, "^[A-Za-z_][A-Za-z0-9_]*$");
        }
    }
}
