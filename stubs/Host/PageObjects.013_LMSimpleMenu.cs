namespace Host
{
    public static partial class PageObjects
    {
        private static readonly Entry s_simpleMenu = Register("Menu", "LMSimpleMenu.DLL", () => new LMSimpleMenu.OBJSimpleMenu());
    }
}
