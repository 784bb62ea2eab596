namespace Host
{
    public static partial class PageObjects
    {
        private static readonly Entry s_popup = Register("Popup window", "LMPopup.DLL", () => new LMPopup.OBJPopup());
    }
}
