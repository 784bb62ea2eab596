namespace Host
{
    public static partial class PageObjects
    {
        private static readonly Entry s_simpleForm = Register("Form", "LMSimpleForm.DLL", () => new LMSimpleForm.OBJSimpleForm());
    }
}
