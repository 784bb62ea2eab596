namespace Host
{
    public static partial class PageObjects
    {
        private static readonly Entry s_jqnavbar = Register("jQuery Mobile navbar", "NorlaBex.DLL", () => new NorlaBex.OBJjQNavbar());
    }
}
