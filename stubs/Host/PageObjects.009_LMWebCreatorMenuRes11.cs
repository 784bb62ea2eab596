namespace Host
{
    public static partial class PageObjects
    {
        /// <summary>The host's own menu object (009's menu editor edits it), so a saved page opens with its menus.</summary>
        private static readonly Entry s_menu = Register("Menu (the host's)", "LMMENU.DLL", () => new Screens.MenuObject());
    }
}
