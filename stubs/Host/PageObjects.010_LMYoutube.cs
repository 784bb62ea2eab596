namespace Host
{
    public static partial class PageObjects
    {
        private static readonly Entry s_youtube = Register("YouTube video", "LMYoutube.DLL", () => new LMYoutube.OBJYoutube());
    }
}
