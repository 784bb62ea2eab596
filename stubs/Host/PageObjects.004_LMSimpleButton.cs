namespace Host
{
    public static partial class PageObjects
    {
        private static readonly Entry s_simpleButton = Register("Button", BelreRio.Constants.STR_DLL_SIMPLEBUTTON, () => new LMSimpleButton.OBJSimpleButton());
    }
}
