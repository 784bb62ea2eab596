namespace Host
{
    public static partial class PageObjects
    {
        private static readonly Entry s_line = Register("Line", "LMLINE.DLL", () => new LMLine.OBJLine());
    }
}
