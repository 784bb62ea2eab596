namespace Host
{
    public static partial class PageObjects
    {
        private static readonly Entry s_formW = Register("Mobile form", "LMFormW.DLL", () => new LMFormW.OBJFormW());
    }
}
